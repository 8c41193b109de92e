/*
 * Sends a kitchen ticket through the preview type: the callback receives the rendered text,
 * PrintIt returns text naming the kitchen, and the queued ticket actions of the order are then
 * expected to clear.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using DORVOLIO.Models.Restaurant;
using DORVOLIO.Restaurant;
using Xunit;

namespace CsTests
{
    /// <summary>A kitchen ticket through the preview.</summary>
    public class ServiceJobTests : DbTest
    {
        [Fact]
        public async Task A_kitchen_ticket_goes_to_the_preview_and_its_lines_are_then_printed()
        {
            S.AddCategories(new ResCategories { CategoryName = "Platos", PrintGroup = 1 });   // a product of no category is on no ticket
            var p = Product(1, "1", "Paella", 5m, 1);
            int id = S.NewOrUpdate(null, "5", "Mesa 5", null).OrderID;
            Line(id, p, 2, action: "Cook");
            string shown = null;
            var text = await S.PrintIt(EnumsRes.PrintType.预览小票ESC_POS格式, id, null, (t, _, _) => { shown = t; return true; }, null);
            Assert.Contains("1 x   2   Paella", shown);
            Assert.Contains("Cocina", text);
            // The actions are cleared after PrintIt has returned, so this polls up to 50 times at
            // 100 ms (about 5 s).
            for (int i = 0; i < 50 && S.GetTicketActions(id).Any(); i++) await Task.Delay(100);
            Assert.Empty(S.GetTicketActions(id));
        }
    }
}
