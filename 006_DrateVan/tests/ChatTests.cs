/*
 * Drives ChatHub through a whole conversation with a fake client side that records every
 * addMessage call as "target < from: text". Each hub call gets a fresh hub that shares the
 * service, the in-memory repository and the recorder, so state passes between calls only through
 * them. Every hub carries the chatUser cookie "visitor7", and a null user stands for the visitor.
 */
using System;
using System.Collections.Generic;
using System.Dynamic;
using System.Security.Principal;
using System.Threading.Tasks;
using DrateVan.Chat;
using DrateVan.Infrastructure.Services;
using DrateVan.Models.Chat;
using Microsoft.AspNet.SignalR;
using Microsoft.AspNet.SignalR.Hubs;
using Xunit;

namespace DrateVan.Tests
{
    public class ChatTests
    {
        /// <summary>The messages the hub sends to the clients, as the host would deliver them.</summary>
        private sealed class Clients : IHubCallerConnectionContext, IGroupManager
        {
            /// <summary>
            /// Each message is recorded as "target &lt; from: text", which the assertions match
            /// literally.
            /// </summary>
            public readonly List<string> Sent = new List<string>();

            private dynamic To(string name)
            {
                // The hub calls addMessage on a dynamic object; the ExpandoObject runs the Action
                // stored under that name.
                dynamic client = new ExpandoObject();
                client.addMessage = new Action<string, string>((from, text) => Sent.Add(name + " < " + from + ": " + text));
                return client;
            }

            public dynamic Caller => To("caller");
            /// <summary>
            /// The group name is used as the target label; excluded connections are ignored.
            /// </summary>
            public dynamic Group(string groupName, params string[] excludeConnectionIds) => To(groupName);
            /// <summary>
            /// Joining a group completes at once and records nothing.
            /// </summary>
            public Task Add(string connectionId, string groupName) => Task.FromResult(0);
        }

        private static ChatHub Hub(IChatService service, Clients clients, string user, params string[] roles)
        {
            // A null user gets an identity with an empty name, which is not authenticated.
            var identity = user == null ? new GenericIdentity("") : new GenericIdentity(user);
            return new ChatHub(service)
            {
                Clients = clients,
                Groups = clients,
                Context = new HubCallerContext
                {
                    ConnectionId = "c-" + user,
                    User = new GenericPrincipal(identity, roles),
                    RequestCookies = new Dictionary<string, Cookie> { { "chatUser", new Cookie { Name = "chatUser", Value = "visitor7" } } }
                }
            };
        }

        /// <summary>A visitor writes, the operator answers; when the visitor leaves the conversation is stored.</summary>
        [Fact]
        public void AConversationGoesThroughTheHubAndIsStoredWhenTheVisitorLeaves()
        {
            var repository = new ListRepository<ChatConversation>();
            var service = new ChatService(repository);
            var clients = new Clients();

            // The operator joins first, so the visitor's message has a group to reach.
            Hub(service, clients, "admin", "Administrator").Join();
            Hub(service, clients, null).Send("Is item 7 in stock?");
            Hub(service, clients, "admin", "Administrator").Answer("visitor7", "Yes.");
            // Wait makes the disconnect, and the storing of the conversation, finish before the
            // asserts run.
            Hub(service, clients, null).OnDisconnected().Wait();

            // The visitor's text reached the "admin" group under the cookie name.
            Assert.Contains("admin < visitor7: Is item 7 in stock?", clients.Sent);
            // The answer reached the visitor's group, sent as "operator".
            Assert.Contains("visitor7 < operator: Yes.", clients.Sent);
            // Exactly one conversation is stored, and only after the disconnect.
            var stored = Assert.Single(repository.Rows);
            Assert.Equal("admin", stored.FirstUser);
            // The visitor's message is recorded with sender "2" and the operator's answer with
            // "1", in that order.
            Assert.Equal(new[] { "2", "1" }, stored.Messages.ConvertAll(m => m.Sender));
        }
    }
}
