using System.Threading.Tasks;
using DrateVan.Infrastructure.Services;
using Microsoft.AspNet.SignalR;

namespace DrateVan.Chat
{
    /// <summary>
    /// The live chat that RouteConfig's MapHubs serves at "signalr" (hub "chatHub"): a visitor's
    /// messages go to the least busy operator (an administrator in Admin/ChatRoom), the operator's
    /// answers to the visitor. Each user is the group of its name, so all its pages get its
    /// messages; a visitor who has not signed in is named by the chatUser cookie. IChatService
    /// keeps each conversation until its user leaves, then stores it.
    /// </summary>
    public class ChatHub : Hub
    {
        private const string CookieName = "chatUser";
        private static readonly ChannelManager channels = new ChannelManager();
        private readonly IChatService chatService;

        public ChatHub(IChatService _chatService)
        {
            chatService = _chatService;
        }

        /// <summary>The visitor's name of the chatUser cookie, else of the connection.</summary>
        private string CookieUser
        {
            get
            {
                Cookie cookie;
                return Context.RequestCookies.TryGetValue(CookieName, out cookie) ? cookie.Value : Context.ConnectionId;
            }
        }

        private string UserName
        {
            get { return Context.User.Identity.IsAuthenticated ? Context.User.Identity.Name : CookieUser; }
        }

        private bool IsOperator
        {
            get { return Context.User.IsInRole("Administrator"); }
        }

        /// <summary>Joins the user's group; an operator takes visitors from then on.</summary>
        public void Join()
        {
            Groups.Add(Context.ConnectionId, UserName);
            if (IsOperator)
            {
                lock (channels)
                {
                    channels.AddOperator(UserName);
                }
            }
        }

        /// <summary>A visitor's message, to the visitor's operator (the least busy one at first).</summary>
        public void Send(string text)
        {
            string operatorName;
            lock (channels)
            {
                operatorName = channels.FindOperatorForClient(UserName);
                if (operatorName == null && channels.GetChannels().Count > 0)
                {
                    operatorName = channels.DistributeClientToOperator(UserName);
                }
            }
            if (operatorName == null)
            {
                Clients.Caller.addMessage("operator", "No operator is online.");
                return;
            }
            chatService.AddMessageToConversation(operatorName, UserName, UserName, text);
            Clients.Group(operatorName).addMessage(UserName, text);
            Clients.Group(UserName).addMessage(UserName, text);
        }

        /// <summary>An operator's answer to a visitor.</summary>
        public void Answer(string client, string text)
        {
            if (!IsOperator)
            {
                return;
            }
            lock (channels)
            {
                channels.AddOperator(UserName);
                channels.AddClientToOperatorsChannel(UserName, client);
            }
            chatService.AddMessageToConversation(UserName, client, UserName, text);
            Clients.Group(client).addMessage("operator", text);
            Clients.Group(UserName).addMessage(UserName + " > " + client, text);
        }

        /// <summary>The stored conversations (JSON): an operator's with the client, a visitor's own.</summary>
        public string GetHistory(string client)
        {
            return chatService.GetConversationHistory(UserName, IsOperator ? client : null, CookieUser);
        }

        /// <summary>The user's conversations are stored when it leaves.</summary>
        public override Task OnDisconnected()
        {
            chatService.SaveConversationsForUser(UserName);
            lock (channels)
            {
                if (IsOperator)
                {
                    channels.RemoveOperator(UserName);
                }
                else
                {
                    channels.RemoveClient(UserName);
                }
            }
            return base.OnDisconnected();
        }
    }
}
