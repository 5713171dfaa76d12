/*
 * Carries only the operator name for a chat room view.
 */
namespace DrateVan.Models.ViewModels
{
    public class ChatRoomModel
    {
        public string OperatorName { get; set; }
    }
}
