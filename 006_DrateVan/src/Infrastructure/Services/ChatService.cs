/*
 * Keeps live chat conversations between two users in a static in-memory list shared by all service
 * instances. When a user's conversations are saved, they move into the database through the
 * repository. Messages are appended to the cached conversation for a user pair, which is created
 * on first use. Saving stamps an end time on every cached conversation involving that user, then
 * persists and evicts them. Both of these paths run under one static lock. History, paging,
 * deletion and counting read only stored conversations, and history is returned as a JSON string.
 */
using DrateVan.Infrastructure.Repositories;
using DrateVan.Models.Chat;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Security;

namespace DrateVan.Infrastructure.Services
{
    public class ChatService : IChatService
    {
        private IGenericRepository<ChatConversation> chatRepo;
        private System.Web.Script.Serialization.JavaScriptSerializer javaScriptSerializer = new System.Web.Script.Serialization.JavaScriptSerializer();
        /// <summary>
        /// Static, so conversations outlive any single request. Every access in this class happens
        /// while holding conversationsCacheLock.
        /// </summary>
        private static List<ChatConversation> conversationsCache = new List<ChatConversation>();
        private static readonly object conversationsCacheLock = new object();

        public ChatService(IGenericRepository<ChatConversation> _chatRepo)
        {
            chatRepo = _chatRepo;
        }

        /// <summary>
        /// Matches the pair in either order, so (a, b) and (b, a) share one conversation. When no
        /// match exists, a new conversation is created and cached, so callers must already hold the
        /// lock.
        /// </summary>
        private ChatConversation GetConversationFromCache(string first, string second)
        {
            foreach (ChatConversation conversation in conversationsCache)
            {
                if ((conversation.FirstUser == first && conversation.SecondUser == second) ||
                    (conversation.FirstUser == second && conversation.SecondUser == first))
                {
                    return conversation;
                }
            }

            var conv = new ChatConversation(first, second);
            conversationsCache.Add(conv);
            return conv;
        }

        private IEnumerable<ChatConversation> GetConversationsFromDataBase(string first, string second)
        {
            // Returns a deferred filter over the repository query; it reaches the database only
            // when enumerated.
            return chatRepo.GetAll()
                .Where(conversation =>
                    (conversation.FirstUser == first && conversation.SecondUser == second) ||
                    (conversation.FirstUser == second && conversation.SecondUser == first)
                );
        }

        private IEnumerable<ChatConversation> GetConversationsForUserFromDataBase(string user)
        {
            return chatRepo.GetAll()
                .Where(conversation =>
                    conversation.FirstUser == user || conversation.SecondUser == user
                );
        }

        public void SaveConversationsForUser(string user)
        {
            lock (conversationsCacheLock)
            {
                // Copied into an array first because the loop below removes items from the list.
                ChatConversation[] conversationsToSave =
                    conversationsCache.Where(conv => conv.FirstUser == user || conv.SecondUser == user).ToArray();

                foreach (ChatConversation conversation in conversationsToSave)
                {
                    conversation.EndTime = DateTime.Now;
                    chatRepo.Add(conversation);
                    conversationsCache.Remove(conversation);
                }
                // One Save writes all conversations added above. The cache entries are removed
                // whether or not it succeeds.
                chatRepo.Save();
            }
        }

        public void AddMessageToConversation(string first, string second, string from, string data)
        {
            lock (conversationsCacheLock)
            {
                var conv = GetConversationFromCache(first, second);
                // Sender is relative to the cached conversation's FirstUser, the user passed first
                // when the conversation was created. If it was created as ("ann", "bob"), a
                // message from "bob" is stored as "2", and so is any sender other than "ann".
                string sender = (conv.FirstUser == from) ? "1" : "2";
                conv.Messages.Add(new ChatMessage() { Sender = sender, Data = data });
            }
        }

        public string GetConversationHistory(string first, string second, string cookieName)
        {
            IEnumerable<ChatConversation> histories;
            // A null second user marks a request from the chatting client; otherwise second is the
            // operator viewing conversations with first.
            bool clientRequest = (second == null);

            if (clientRequest)
            {
                histories = GetConversationsForUserFromDataBase(first);

                // Browse the chat history of unauthenticated user.
                if (first != cookieName)
                {
                    // When the cookie name differs from first, conversations stored under the
                    // cookie name are merged in and ordered by ID.
                    var otherHistories = GetConversationsForUserFromDataBase(cookieName);
                    histories = histories.Concat(otherHistories).OrderBy(x => x.ID);
                }
            }
            else // Operator requests conversation.
            {
                histories = GetConversationsFromDataBase(first, second);

                // For an operator outside the Administrator role, conversations between each
                // administrator other than first and that operator are added, then everything is
                // ordered by ID.
                if (!Roles.IsUserInRole(second, "Administrator"))
                {
                    var adminUsers = Roles.GetUsersInRole("Administrator");
                    foreach (string adminUser in adminUsers)
                    {
                        if (adminUser != first)
                        {
                            var adminHistories = GetConversationsFromDataBase(adminUser, second);
                            histories = histories.Concat(adminHistories);
                        }
                    }
                    histories = histories.OrderBy(x => x.ID);
                }
            }

            // Count runs the query; when nothing matches, null is returned instead of JSON.
            if (histories.Count() > 0)
            {
                // For client requests, any participant other than first is shown as "operator".
                // Times are formatted as hours:minutes:seconds day/month/year.
                var result = histories.Select(conversation => new
                {
                    first = conversation.FirstUser != first && clientRequest == true ? "operator" : conversation.FirstUser,
                    second = conversation.SecondUser != first && clientRequest == true ? "operator" : conversation.SecondUser,
                    start = conversation.StartTime.ToString("HH:mm:ss dd/MM/yyyy"),
                    end = conversation.EndTime.ToString("HH:mm:ss dd/MM/yyyy"),
                    messages = conversation.Messages.ToArray()
                }).ToArray();

                return javaScriptSerializer.Serialize(result);
            }
            return null;
        }

        public List<ChatConversation> GetConversations(int index, int count)
        {
            int convCount = chatRepo.GetAll().Count();
            // Clamps count so the range stops at the last conversation: with 10 stored, index 8
            // and count 5 gives count 2. A negative index or one beyond the total still makes
            // GetRange throw.
            count = ((index + count) > convCount) ? convCount - index : count;
            // Loads every stored conversation into memory before taking the range.
            List<ChatConversation> conversations = chatRepo.GetAll().ToList<ChatConversation>();
            return conversations.GetRange(index, count);
        }

        public void DeleteConversation(int convId)
        {
            // First throws when no conversation has this ID, so nothing is deleted or saved.
            var conv = chatRepo.FindBy(x => x.ID == convId).First();
            chatRepo.Delete(conv);
            chatRepo.Save();
        }

        public int GetConversationsCount()
        {
            return chatRepo.GetAll().Count();
        }
    }
}
