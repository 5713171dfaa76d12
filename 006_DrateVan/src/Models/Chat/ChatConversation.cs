/*
 * A chat between two users, stored as one row whose Conversation column holds the message list as
 * JSON. Reading Conversation serializes the current Messages. The text loaded into Conversation is
 * kept raw and becomes Messages only when Messages is first read.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Web;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Web.Script.Serialization;

namespace DrateVan.Models.Chat
{
    [Table("StoreChatConversations")]
    public class ChatConversation
    {
        public ChatConversation() 
        {
        }

        public ChatConversation(string first, string second) 
        {
            Messages = new List<ChatMessage>();
            FirstUser = first;
            SecondUser = second;
            // Start time is local server time; EndTime keeps DateTime's default value.
            StartTime = DateTime.Now;
            
        }

        /// <summary>
        /// Shared by every instance for both directions of the JSON conversion.
        /// </summary>
        static JavaScriptSerializer javascriptSerializer = new JavaScriptSerializer();
        string _conversation = null;

        [Key]
        public int ID { get; set; }

        public DateTime StartTime { get; set; }

        public DateTime EndTime { get; set; }

        public string FirstUser { get; set; }

        public string SecondUser { get; set; }

        public string Conversation
        {
            get
            {
                return javascriptSerializer.Serialize(Messages);
            }
            set 
            {
                _conversation = value;
            }
        }
           

        List<ChatMessage> _messages;

        [NotMapped]
        public List<ChatMessage> Messages
        {
            get
            {
                // Deserializes at most once: after the first read _messages is set, so a later
                // Conversation assignment does not refresh it.
                if (_messages == null && _conversation != null)
                    DeserializeConversationToMessages();
                return _messages;
            }
            set { _messages = value; }
        }

        private void DeserializeConversationToMessages()
        {
            Messages = javascriptSerializer.Deserialize<List<ChatMessage>>(_conversation);
        }
       
    }

    public class ChatMessage
    {
        public string Sender { get; set; }

        public string Data { get; set; }

    }
}
