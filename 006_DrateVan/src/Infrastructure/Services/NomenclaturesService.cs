/*
 * Reads warehouse reference data through five generic repositories and exposes it as list
 * properties. Each getter queries its repository again on every read and returns a new list.
 * Partners, objects and users are filtered to rows whose Deleted flag is 0, while item groups and
 * currencies come back unfiltered. Item groups are also shaped into a menu tree: groups with codes
 * of at most three characters become roots, and BuildItemsGroupsSubTree attaches their children by
 * code prefix. The repositories passed to the constructor are the only state the class holds.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using DrateVan.Infrastructure.Repositories;
using DrateVan.Models.WarehousePro;
using DrateVan.Models.Menu;

namespace DrateVan.Infrastructure.Services
{
    public class NomenclaturesService : INomenclaturesService
    {
        /// <summary>
        /// Assigned once in the constructor and only read afterwards.
        /// </summary>
        private IGenericRepository<WarehouseProPartner> warehouseProPartnersRepo;
        private IGenericRepository<WarehouseProObject> warehouseProObjectsRepo;
        private IGenericRepository<WarehouseProUser> warehouseProUsersRepo;
        private IGenericRepository<WarehouseProItemsGroup> warehouseProItemsGroupsRepo;
        private IGenericRepository<WarehouseProCurrency> warehouseProCurrenciesRepo;

        public NomenclaturesService(IGenericRepository<WarehouseProPartner> _warehouseProPartnersRepo, 
                                    IGenericRepository<WarehouseProObject> _warehouseProObjectsRepo,
                                    IGenericRepository<WarehouseProUser> _warehouseProUsersRepo,
                                    IGenericRepository<WarehouseProItemsGroup> _warehouseProItemsGroupsRepo,
                                    IGenericRepository<WarehouseProCurrency> _warehouseProCurrenciesRepo
                                    )
        {
            warehouseProPartnersRepo = _warehouseProPartnersRepo;
            warehouseProObjectsRepo = _warehouseProObjectsRepo;
            warehouseProUsersRepo = _warehouseProUsersRepo;
            warehouseProItemsGroupsRepo = _warehouseProItemsGroupsRepo;
            warehouseProCurrenciesRepo = _warehouseProCurrenciesRepo;
        }

        /// <summary>
        /// Fills node.StoreMenuChild with the groups whose code starts with this node's code, is
        /// longer, and extends no other such group, then recurses into each. Recursion stops at a node whose code no group
        /// extends. Each node costs one repository query.
        /// </summary>
        private void BuildItemsGroupsSubTree(StoreMenuItem node)
        {
            // Of the longer codes with this prefix, only those not extending another such code are
            // kept, so a group appears under its nearest ancestor only.
            var descendants = warehouseProItemsGroupsRepo
                .FindBy(x => x.Code.StartsWith(node.Code) && x.Code.Length > node.Code.Length)
                .OrderBy(x => x.Name)
                .ToList();

            // Example: for node code "01" with descendants "0101", "0102" and "010101", "010101"
            // starts with "0101", so it is dropped here. Only "0101" and "0102" become children,
            // and "010101" is picked up when "0101" is expanded. Children keep the name order from
            // the query.
            node.StoreMenuChild = descendants
                .Where(x => !descendants.Any(y => y.Code.Length < x.Code.Length
                                                  && x.Code.StartsWith(y.Code, StringComparison.Ordinal)))
                .Select(x =>
                            new StoreMenuItem
                            {
                                Text = x.Name
                                ,Title = x.Name
                                ,ParentID = node.ID
                                ,Code = x.Code
                                ,Link = "#/GroupId/" + x.ID
                                ,MenuGroupID = 1
                            }
                        )
                .ToList();

            // Each level has strictly longer codes than its parent, so the recursion depth is
            // bounded by the longest group code.
            foreach (StoreMenuItem item in node.StoreMenuChild)
            {
                BuildItemsGroupsSubTree(item);
            }
        }

        public List<WarehouseProPartner> PartnersList
        {
            get
            {
                // Only rows with Deleted equal to 0 are returned. No ordering is applied, so the
                // order is whatever the repository yields.
                return warehouseProPartnersRepo.FindBy(x => x.Deleted == 0)
                                            .ToList();
            }
        }

        public List<WarehouseProObject> ObjectsList
        {
            get
            {
                return warehouseProObjectsRepo.FindBy(x => x.Deleted == 0)
                                            .ToList();
            }
        }

        public List<WarehouseProUser> UsersList
        {
            get
            {
                return warehouseProUsersRepo.FindBy(x => x.Deleted == 0)
                                            .ToList();
            }
        }

        public List<WarehouseProItemsGroup> ItemGroupsList
        {
            get
            {
                // Unlike the partner, object and user lists, this list applies no Deleted filter,
                // but it is sorted by name.
                return warehouseProItemsGroupsRepo.GetAll()
                                                  .OrderBy(x => x.Name)
                                                  .ToList();
            }
        }

        public List<StoreMenuItem> ItemGroupsAsMenuItems
        {
            get
            {
                // Groups with codes of up to three characters are treated as roots and given
                // ParentID -1. The projection after AsEnumerable runs as LINQ to Objects on the
                // rows already fetched.
                var results = warehouseProItemsGroupsRepo
                    .FindBy(x => x.Code.Length <= 3)
                    .OrderBy(x => x.Name)
                    .AsEnumerable()
                    .Select(x => 
                                new StoreMenuItem
                                {
                                    Text = x.Name
                                    ,Title = x.Name
                                    ,ParentID = -1
                                    ,Code = x.Code
                                    ,Link = "#/GroupId/" + x.ID
                                    ,MenuGroupID = 1
                                }
                            )
                    .ToList();

                // Each root is expanded into its full subtree. Building the menu therefore costs
                // one query for the roots plus one query per node in the tree.
                foreach (StoreMenuItem item in results)
                {
                    BuildItemsGroupsSubTree(item);
                }

                return results;
            }
        }

        public Array PriceGroupList
        {
            get
            {
                // This is not repository-backed: it returns every value of the GoodPriceGroup enum
                // as an untyped Array, and callers must cast the elements.
                return Enum.GetValues(typeof(Telbebex.Common.CommonModule.GoodPriceGroup));
            }
        }

        public List<WarehouseProCurrency> CurrenciesList
        {
            get
            {
                // Returns every currency row with no filter and no ordering.
                return warehouseProCurrenciesRepo.GetAll().ToList();
            }
        }
    }
}
