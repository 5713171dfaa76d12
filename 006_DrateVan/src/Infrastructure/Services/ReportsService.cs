/*
 * Records one view of a store item per call, with the visitor's IP address, the item ID, a user ID
 * and the local time, and saves it at once. Authenticated visitors are stored under their
 * WebSecurity user ID, and anonymous ones under a generated negative ID.
 */
using System;
using System.Linq;
using System.Web;
using DrateVan.Models.Common;
using DrateVan.Infrastructure.Repositories;
using DrateVan.Models.WarehousePro;

namespace DrateVan.Infrastructure.Services
{
    public class ReportsService : IReportsService
    {
        private IGenericRepository<StoreTracker> storeTrackerRepo;

        public ReportsService(IGenericRepository<StoreTracker> _storeTrackerRepo)
        {
            this.storeTrackerRepo = _storeTrackerRepo;
        }

        public void TrackItem(int itemID)
        {
            int usrID = 0;
            //prepare the current user ID
            if (!WebMatrix.WebData.WebSecurity.IsAuthenticated)
            {
                //if the guest is not authenticated we mark his ID with negative number       
                if (storeTrackerRepo.GetAll().Any())
                {
                    // Each anonymous view gets a new ID one below the smallest UserID stored so
                    // far: with a minimum of -3, the new row gets -4.
                    usrID = storeTrackerRepo.GetAll().Min(x => x.UserID) - 1;
                }
                else
                {
                    // An empty tracker starts anonymous IDs at -1.
                    usrID = -1;
                }
            }
            else
            {
                usrID = WebMatrix.WebData.WebSecurity.CurrentUserId;
            }

            //add the view log to our tracker
            storeTrackerRepo.Add(new StoreTracker() { IPAddress = HttpContext.Current.Request.ServerVariables["REMOTE_ADDR"], 
                                                      ItemID = itemID,
                                                      UserID = usrID,
                                                      VisitDateTime = DateTime.Now });
            storeTrackerRepo.Save();
        }
    }
}
