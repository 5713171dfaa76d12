/*
 * Builds three goods groups whose codes each extend their parent's code by three characters. It
 * checks that NomenclaturesService's menu tree nests them Food, Fruit, Apples, with a single root
 * and each group appearing once under its parent.
 */
using DrateVan.Infrastructure.Services;
using DrateVan.Models.WarehousePro;
using Xunit;

namespace DrateVan.Tests
{
    public class MenuTests
    {
        /// <summary>The menu editor's tree of the warehouse's goods groups puts each group under its parent only.</summary>
        [Fact]
        public void GoodsGroupsThreeLevelsDeepStandOnceEachUnderTheirParent()
        {
            var groups = new ListRepository<WarehouseProItemsGroup>();
            groups.Rows.Add(new WarehouseProItemsGroup { ID = 1, Code = "001", Name = "Food" });
            groups.Rows.Add(new WarehouseProItemsGroup { ID = 2, Code = "001002", Name = "Fruit" });
            groups.Rows.Add(new WarehouseProItemsGroup { ID = 3, Code = "001002003", Name = "Apples" });

            var root = Assert.Single(new NomenclaturesService(null, null, null, groups, null).ItemGroupsAsMenuItems);

            var fruit = Assert.Single(root.StoreMenuChild);
            Assert.Equal("Fruit", fruit.Text);
            Assert.Equal("Apples", Assert.Single(fruit.StoreMenuChild).Text);
        }
    }
}
