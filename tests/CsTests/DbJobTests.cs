/*
 * Runs each back-end job of Rservice against the fresh database from DbTest: categories, products,
 * desks and customer groups, an order from opening to archive, cancelling, settings and their
 * cache, schema builders, reports, the task queue and DataTable conversion. The asserts record the
 * exact values the service returns, such as affected-row counts, list order and computed totals.
 * WaitFor polls for work that shows up only later, such as units on order and the printed flag.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using DORVOLIO.Models.Entity;
using DORVOLIO.Models.Restaurant;
using DORVOLIO.Restaurant;
using Xunit;

namespace CsTests
{
    /// <summary>One test a job of the back end, through Rservice on a database made for it.</summary>
    public class DbJobTests : DbTest
    {
        [Fact]
        public void Categories_are_counted_listed_by_print_group_edited_and_deleted()
        {
            Assert.Equal(1, S.AddCategories(new ResCategories { CategoryName = "Postres", PrintGroup = 2 }));
            S.AddCategories(new ResCategories { CategoryName = "Bebidas", PrintGroup = 1 });
            Assert.Equal(2, S.CategorieCount);
            var list = S.LoadCategories();
            // Bebidas has print group 1 and Postres has print group 2, so Bebidas is listed first
            // even though it was added second.
            Assert.Equal(new[] { "Bebidas", "Postres" }, list.Select(c => c.CategoryName));
            list[0].CategoryName = "Vinos";
            Assert.Equal(1, S.EditCategories(list[0]));
            Assert.Equal(1, S.DeleteCategories(list[1].CategoryID));
            Assert.Equal("Vinos", S.LoadCategories().Single().CategoryName);
        }

        [Fact]
        public void Products_are_numbered_found_edited_counted_on_order_and_deleted()
        {
            S.AddCategories(new ResCategories { CategoryName = "Bebidas", PrintGroup = 1 });
            // On an empty product table the next code is 1. After products 1 and 2 are added, it
            // is 3.
            Assert.Equal(1, S.NextProductCode);
            var p = Product(1, "A1", "Agua", 1.5m, 1);
            Product(2, "C1", "Cafe", 1.2m, 1);
            Assert.Equal(3, S.NextProductCode);
            Assert.Equal(2, S.ProductCount());
            // "af" finds Cafe by part of its name. With category 1 and the last flag true, "A"
            // returns Agua alone.
            Assert.Equal("Cafe", S.GetProducts(false, null, "af", false).Single().ProductName);
            Assert.Equal("Agua", S.GetProducts(false, 1, "A", true).Single().ProductName);
            p.ProductName = "Agua con gas";
            Assert.Equal(1, S.EditProduct(p));
            // Two calls for product 1, with 3 and 2, give 5 units on order, so the amounts add up.
            // WaitFor keeps polling until a product shows 5.
            S.结账操作菜品数量(1, 3);
            S.结账操作菜品数量(1, 2);
            var onOrder = WaitFor(() => S.ProductUnitsOnOrder().SingleOrDefault(x => x.UnitsOnOrder == 5));
            Assert.Equal("Agua con gas", onOrder.ProductName);
            Assert.Equal("Bebidas", S.ProductUnitsOnOrderByCategory().Single().resCategories.CategoryName);
            Assert.Equal(1, S.DeleteProduct(2));
            Assert.Equal(1, S.ProductCount());
        }

        [Fact]
        public void Desks_show_their_open_order_and_groups_their_second_price()
        {
            // Group 1 uses the second price. Group 2, named 隐藏, is later missing from
            // GetCusGroupInit but is counted by GetCusGroup.
            S.AddCusGroupName(new CusGroupName { CusGroupname = "Terraza", UsePrice2 = true });
            S.AddCusGroupName(new CusGroupName { CusGroupname = "隐藏" });
            S.AddCustomer(new ResCustomersLite { CustomerID = "5", CompanyName = "Mesa 5", CusGroup = 1, username = "u", password = "p" });
            S.AddCustomer(new ResCustomersLite { CustomerID = "12", CompanyName = "Mesa 12", CusGroup = 1 });
            int order = S.NewOrUpdate(null, "5", "Mesa 5", null).OrderID;
            var desks = S.DeskInit(new MesasOptions { Search = "Mesa" });
            Assert.Equal(2, desks.DeskConut);
            // Desk "5" comes before "12", even though "12" would sort first as text.
            Assert.Equal(new[] { "5", "12" }, desks.DeskList.Select(d => d.CustomerID));
            Assert.Equal(order, desks.DeskList[0].OrderID);
            // 服务中 is the status given to desk 5, which holds the open order.
            Assert.Equal("服务中", desks.DeskList[0].Status);
            Assert.Equal("Terraza", desks.DeskList[0].groupName.CusGroupname);
            Assert.Equal("12", S.DeskLoad(new MesasOptions { Search = "12" }).Single().CustomerID);
            Assert.Equal(2, S.GetCustomersCount());
            Assert.Equal("Mesa 5", S.GetCustomerInfo(order).CompanyName);
            Assert.Equal(1, S.EditCustomer(new ResCustomersLite { CustomerID = "5", CompanyName = "Mesa cinco", CusGroup = 1, username = "x" }));
            var five = S.DeskLoad(new MesasOptions { Search = "5" }).Single();
            Assert.Equal(("Mesa cinco", "u"), (five.CompanyName, five.username));
            Assert.Equal("Terraza", S.GetCusGroupInit().Single().CusGroupname);
            S.AddCustomer(new ResCustomersLite { CustomerID = "20", CompanyName = "Barra 20" });   // in no group: not listed
            // Only groups that have customers are returned, and each name is prefixed with its
            // count: desks 5 and 12 give "2:Terraza".
            Assert.Equal("2:Terraza", S.CustomerGroupRefresh().Single().CusGroupname);
            Assert.Equal(2, S.GetCusGroup().Count);
            Assert.Equal(1, S.DeleteCustomer("12"));
            // Group 1 is deleted and group 2 is renamed, so only Barra remains.
            Assert.Equal(1, S.EditCusGroupName(new CusGroupName { CusGroupID = 2, CusGroupname = "Barra" }));
            Assert.Equal(1, S.DeleteCusGroupName(1));
            Assert.Equal("Barra", S.GetCusGroup().Single().CusGroupname);
        }

        [Fact]
        public void An_order_is_opened_filled_totalled_printed_and_archived()
        {
            S.AddCategories(new ResCategories { CategoryName = "Platos", PrintGroup = 1 });
            var p = Product(1, "1", "Paella", 5m, 1);
            var pack = S.NewOrUpdate(null, "5", "Mesa 5", null);
            int id = pack.OrderID;
            // Order IDs are the date as yyMMdd times 100 plus a running number, so the first order
            // of the day ends in 01.
            Assert.Equal(Convert.ToInt32(DateTime.Now.ToString("yyMMdd")) * 100 + 1, id);
            Assert.Equal("Paella", pack.OrdersMenu.Single().ProductName);
            Line(id, p, 3, 10, "Cook");
            Line(id, p, 1);
            // 3 at 5 with a 10% discount gives 13.5, and 1 at 5 gives 5, for a total of 18.5. The
            // stored subtotal matches.
            Assert.Equal(13.5m + 5m, S.OrderTotal(id));
            Assert.Equal(18.5m, S.GetTicket(id).SubTotal);
            Assert.Equal(2, S.OrderDetailsCount(id));
            // Lines for code "1" sum to 3 + 1 = 4. An unknown code "9" counts as 0.
            Assert.Equal(4m, S.OrderDetailsQuantityTotal(id, "1"));
            Assert.Equal(0m, S.OrderDetailsCount(id, "9"));
            Assert.Equal(2, S.RefreshOrderDetalis(id).Count);
            // Filtering by action "Cook" keeps only the line of 3.
            Assert.Equal(3m, S.RefreshOrderDetalis(id, "Cook").Single().Quantity);
            Assert.Equal(new[] { "Cook" }, S.GetTicketActions(id));
            Assert.Equal(4m, S.OrdersMenu(id, null).Sum(m => m.Quantity ?? 0));
            Assert.Equal(0m, S.OrderDiscount(id));
            Assert.Equal(1, S.OrderBody(id));
            // With no invoice label, the label is just the order ID followed by "-".
            Assert.Equal($"{id}-", S.OrderLabelOrderID(id));
            Assert.Equal(1, S.OrderUnFinishCount());
            var details = S.GetTicketDetails(id);
            Assert.Equal(18.5m, details.Sum(d => d.Total));
            Assert.Contains("10%", S.单据税率(details));
            Assert.Equal(1, S.GetTicketCookDetails(id, EnumsRes.PrintType.不限, false).Count(d => d.Quantity == 3));

            // With these arguments PrintAuto returns true and gives the order the first invoice
            // number, 1.
            Assert.True(S.PrintAuto(id, true, false, 0));
            Assert.Equal(1, S.GetTicket(id).FacturaID);
            S.Print(id, EnumsRes.PrintType.结账单);
            // Printing finishes later, so the test polls until IsPrinted is set.
            WaitFor(() => S.GetTicket(id).IsPrinted ? "printed" : null);

            // The status is written straight to the table so that 存入历史报表 archives the order.
            // History is then read by invoice number 1.
            Startup.fsql.Update<ResOrders>().Set(a => a.Status, "已结账").Where(a => a.OrderID == id).ExecuteAffrows();
            S.存入历史报表();
            Assert.Equal(18.5m, S.GetTicketHitory(1).SubTotal);
            Assert.Equal(new[] { 1m, 3m }, S.GetTicketDetailsHitory(1).Select(d => d.Quantity).OrderBy(q => q));
        }

        [Fact]
        public void An_order_without_lines_is_cancelled()
        {
            int id = S.NewOrUpdate(null, "5", "Mesa 5", null).OrderID;
            // A second order on the same day gets the next number.
            Assert.Equal(id + 1, S.NewOrUpdate(null, "6", "Mesa 6", null).OrderID);
            // RecordHisTotal on an order with no lines removes it.
            S.RecordHisTotal(id);
            Assert.Null(S.GetTicket(id));
            S.CancelDesk(id + 1);
            Assert.Equal(0, S.OrderUnFinishCount());
        }

        [Fact]
        public void Settings_are_added_read_through_the_cache_changed_and_deleted()
        {
            S.AddConfig(new configWeb { keyname = "Print", kevalue = "true", Descr = "print" });
            S.AddInt("Copies", 2, "copies");
            // loadCfg(true) reloads the cache, and the GetConfig readers read from that cache.
            S.loadCfg(true);
            Assert.True(S.GetConfigBool("Print"));
            Assert.Equal(2, S.GetConfigInt("Copies"));
            // SetConfig writes one row, but the cached value stays 2 until the next reload.
            Assert.Equal(1, S.SetConfig("Copies", "3"));
            Assert.Equal(2, S.GetConfigInt("Copies"));
            S.loadCfg(true);
            Assert.Equal(3, S.GetConfigInt("Copies"));
            Assert.Equal("3", S.GetConfigFromkeyname("Copies"));
            Assert.Equal(1, S.UpdateConfig("Print", "false"));
            var copies = S.LoadConfigs("cop").Single();
            copies.kevalue = "4";
            Assert.Equal(1, S.UpdateConfig(copies));
            copies.Descr = "copias";
            Assert.Equal(1, S.EditConfig(copies));
            Assert.Equal("copias", S.LoadConfigs("4").Single().Descr);
            S.AddConfig(new configWeb { keyname = "kPrintCopies", kevalue = "1", Descr = "kPrintCopies" });
            // UpdateConfigInt marks the key as an integer, which shows as KeyType 1.
            S.UpdateConfigInt(EnumsRes.ConfigKey.kPrintCopies);
            Assert.Equal(1, S.LoadConfigs("kPrintCopies").Single().KeyType);
            S.DelSetting("Print");
            S.DelSetting("kPrintCopies");
            // The two DelSetting calls and this delete remove the three settings that were added,
            // leaving an empty list.
            Assert.Equal(1, S.DeleteConfig(copies.ID));
            Assert.Empty(S.LoadConfigsLite());
        }

        [Fact]
        public void Schema_builders_add_a_column_and_its_default()
        {
            Startup.fsql.Ado.ExecuteNonQuery(S.TableAddColumn("TaskList", "Owner", "nvarchar(50)", "'nadie'"));
            for (int i = 0; i < 2; i++) Startup.fsql.Ado.ExecuteNonQuery(S.TableAddColumn("TaskList", "Note", "nvarchar(50)"));   // a second run finds the column
            // The insert sets only Owner, so Code takes the default "new" set here.
            Startup.fsql.Ado.ExecuteNonQuery(S.TableColumnSetDefaultValue("[TaskList]", "Code", "new"));
            Startup.fsql.Ado.ExecuteNonQuery("INSERT INTO TaskList (Owner) VALUES ('yo')");
            Assert.Equal("yo/new", S.SQL_quiry1("SELECT Owner + '/' + Code FROM TaskList"));
        }

        [Fact]
        public void Reports_read_the_day_the_month_and_the_history()
        {
            int id = S.NewOrUpdate(null, "5", "Mesa 5", null).OrderID;
            // The order is written directly as paid today, with cash and subtotal 20 and invoice
            // 7.
            Startup.fsql.Update<ResOrders>().Set(a => a.Status, "已结账").Set(a => a.OrderDate, DateTime.Now).Set(a => a.RequiredDate, DateTime.Now)
                .Set(a => a.Cash, 20m).Set(a => a.SubTotal, 20m).Set(a => a.FacturaID, 7).Where(a => a.OrderID == id).ExecuteAffrows();
            var day = S.LoadReportDay(out var uuids, new Rservice.ReportOptions { Status = "已结账", OrderDate1 = DateTime.Today });
            Assert.Equal(id, day.Single().OrderID);
            Assert.Equal(20m, S.ReportTotal(day).Cash);
            // The full report takes the status "Pagado", while the day report above takes 已结账.
            // IsReportMounth asks for month totals.
            var full = S.LoadReport(new Rservice.ReportOptions { Status = "Pagado", OrderDate1 = DateTime.Today, IsReportMounth = true });
            Assert.Equal(20m, full.ResReportTotal.Single().SubTotal);
            S.存入历史报表();
            var history = S.LoadReportHistory(out _, new Rservice.ReportOptions { OrderDate1 = DateTime.Today });
            Assert.Equal(7, history.Single().FacturaID);
            // The archived order had no lines, so invoice 7 has no detail rows.
            Assert.Empty(S.ReportDayDetalis(7, true));
        }

        [Fact]
        public void The_task_queue_hands_out_the_oldest_open_task()
        {
            S.AddTaskList(new TaskList { Code = null });
            S.AddTaskList(new TaskList { Code = null });
            // Of two open tasks, the one with the lowest ID comes first. Once it is marked "done",
            // task 2 is handed out and GetTaskList lists only one.
            var first = S.GetTop1TaskList();
            Assert.Equal(1, first.ID);
            Assert.Equal(1, S.UpdateTaskList(first.ID, "done"));
            Assert.Equal(2, S.GetTop1TaskList().ID);
            Assert.Single(S.GetTaskList());
            // DeleteAllTaskList returns 2, one for each task row removed.
            Assert.Equal(2, S.DeleteAllTaskList());
        }

        [Fact]
        public void Lists_go_to_a_DataTable_and_back()
        {
            var list = new List<TaskList> { new TaskList { ID = 1, Code = "a" }, new TaskList { ID = 2, Code = "b" } };
            // The round trip through a DataTable keeps the rows and their order.
            var back = S.DataTableToGeneric<TaskList>(S.GenericToDataTable(list));
            Assert.Equal(new[] { "a", "b" }, back.Select(t => t.Code));
        }

        /// <summary>
        /// Polls up to 100 times, every 50 ms (about 5 seconds), and returns the first non-null
        /// value. Otherwise it throws TimeoutException.
        /// </summary>
        static T WaitFor<T>(Func<T> read) where T : class
        {
            for (int i = 0; i < 100; i++)
            {
                var v = read();
                if (v != null) return v;
                System.Threading.Thread.Sleep(50);
            }
            throw new TimeoutException();
        }
    }
}
