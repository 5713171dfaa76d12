/*
 * Declares chat operations: saving a user's conversations, adding messages between two
 * participants, deleting a conversation by ID, reading history, and counting and listing
 * conversations.
 */
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Web;
using Telbebex.Common;
using DrateVan.Models.Chat;
using Resources;

namespace DrateVan.Infrastructure.Services
{
    public interface IChatService
    {
        void SaveConversationsForUser(string user);
        void AddMessageToConversation(string first, string second, string from, string data);
        void DeleteConversation(int convId);
        string GetConversationHistory(string first, string second, string cookieName);
        int GetConversationsCount();
        /// <summary>
        /// Pairs with GetConversationsCount so callers can page through conversations by index and
        /// count.
        /// </summary>
        List<ChatConversation> GetConversations(int index, int count);
    }
}
