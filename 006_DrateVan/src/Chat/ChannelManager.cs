/*
 * Tracks chat channels in memory by mapping each operator name to the set of client names assigned
 * to that operator. Operators must be added before clients can be placed with them.
 * DistributeClientToOperator gives a new client to whichever operator currently holds the fewest
 * clients, and the lookup methods scan these sets to find a client's operator. Methods that index
 * by operator name throw KeyNotFoundException for an unknown operator.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace DrateVan.Chat
{
    public class ChannelManager
    {
        private Dictionary<string, HashSet<string>> channels { get; set; }

        public ChannelManager()
        {
            channels = new Dictionary<string, HashSet<string>>();
        }

        public void AddOperator(string operatorName)
        {
            if (!channels.ContainsKey(operatorName))
            {
                channels.Add(operatorName, new HashSet<string>());
            }
        }

        public HashSet<string> GetOperatorsClients(string name)
        {
            return channels[name];
        }

        public void RemoveOperator(string operatorName)
        {
            // Any clients still in this operator's set are dropped along with it rather than
            // reassigned.
            channels.Remove(operatorName);
        }

        public void RemoveClient(string clientName)
        {
            foreach (var channel in channels)
            {
                if (channel.Value.Contains(clientName))
                {
                    channel.Value.Remove(clientName);
                }
            }
        }

        public string DistributeClientToOperator(string clientName)
        {
            string operatorName = FindLeastBusyOperator();

            channels[operatorName].Add(clientName);

            return operatorName;
        }

        public string FindOperatorForClient(string clientName)
        {
            string operatorName = null;

            for (int i = 0; i < channels.Count; i++)
            {
                var currentChannel = channels.ElementAt(i);

                if (currentChannel.Value.Contains(clientName))
                {
                    operatorName = currentChannel.Key;
                    break;
                }
            }

            return operatorName;
        }

        public bool ChannelExists(string Operator, string user)
        {
            return channels[Operator].Contains(user);
        }

        public void AddClientToOperatorsChannel(string Operator, string user)
        {
            channels[Operator].Add(user);
        }

        public Dictionary<string, HashSet<string>> GetChannels()
        {
            return channels;
        }

        private string FindLeastBusyOperator()
        {
            // Throws InvalidOperationException when no operators exist. OrderBy is stable, so ties
            // go to the first operator in enumeration order; with counts 2, 0, 0 the second
            // operator is picked.
            return channels.OrderBy(x => x.Value.Count).First().Key;
        }
    }
}
