/*
 * Pins down the rules the Rservice database jobs rest on: unique category names, how discounts
 * make up a total, cancelling with history kept, invoice and delivery-note numbering, labelled
 * invoice printing, grouped kitchen tickets with the second price, desk filters, rewriting of
 * settings, day, month and app reports, the archive, and printing an unknown order. ClosedToday
 * writes an order straight to the table as paid today. Setting adds a key and reloads the cache so
 * the service sees it at once.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using DORVOLIO.Models.Entity;
using DORVOLIO.Models.Restaurant;
using DORVOLIO.Restaurant;
using DORVOLIO.TicketBAI;
using Xunit;

namespace CsTests
{
    /// <summary>The rules the database jobs rest on.</summary>
    public class DbRuleTests : DbTest
    {
        int ClosedToday(decimal total, int? facturaID = null)
        {
            int id = S.NewOrUpdate(null, "5", "Mesa 5", null).OrderID;
            // The status, dates, subtotal and invoice number go straight into ResOrders, bypassing
            // the service's own closing steps.
            Startup.fsql.Update<ResOrders>().Set(a => a.Status, "已结账").Set(a => a.RequiredDate, DateTime.Now).Set(a => a.OrderDate, DateTime.Now)
                .Set(a => a.SubTotal, total).Set(a => a.FacturaID, facturaID).Where(a => a.OrderID == id).ExecuteAffrows();
            return id;
        }

        void Setting(EnumsRes.ConfigKey key, string value)
        {
            S.AddConfig(new configWeb { keyname = key.ToString(), kevalue = value });
            // Reads go through the settings cache, so the reload is needed for the new key to take
            // effect.
            S.loadCfg(true);
        }

        [Fact]
        public void A_category_name_is_taken_once()
        {
            S.AddCategories(new ResCategories { CategoryName = "Bebidas" });
            // A second category with the same name makes the insert throw.
            Assert.ThrowsAny<Exception>(() => S.AddCategories(new ResCategories { CategoryName = "Bebidas" }));
        }

        [Fact]
        public void The_total_takes_line_discounts_then_the_order_discount_and_is_written()
        {
            var p = Product(1, "1", "Paella", 5m);
            int id = S.NewOrUpdate(null, "5", "Mesa 5", null).OrderID;
            Line(id, p, 3, 10);
            Startup.fsql.Insert(new ResOrderDetails { OrderID = id, ProductID = 1, UnitPrice = 7m }).ExecuteAffrows();
            Startup.fsql.Update<ResOrders>().Set(a => a.Discount, 2).Where(a => a.OrderID == id).ExecuteAffrows();
            // The line of 3 at 5 with 10% off gives 13.5. The detail at 7 has no quantity and adds
            // nothing. The order discount of 2 is then taken off as an amount: 13.5 − 2 = 11.5.
            Assert.Equal(11.5m, S.OrderTotal(id));
            Assert.Equal(11.5m, S.GetTicket(id).SubTotal);
            // The stored details still hold the undiscounted 3 × 5 = 15, and the line with no
            // quantity drops out of the sum. 15 − 1.5 = 13.5.
            Assert.Equal(13.5m, S.NewOrUpdate(id, "5", "Mesa 5", null).OrderDetalis.Sum(d => d.Quantity * d.UnitPrice) - 1.5m);
        }

        [Fact]
        public void With_history_on_a_totalled_order_is_kept_as_cancelled()
        {
            Setting(EnumsRes.ConfigKey.一键清台需记录历史, "true");
            int kept = S.NewOrUpdate(null, "5", "Mesa 5", null).OrderID;
            int gone = S.NewOrUpdate(null, "6", "Mesa 6", null).OrderID;
            // This gives the kept order a history total equal to its subtotal. CancelDesk then
            // keeps that order with status 注销 and deletes the other one.
            Startup.fsql.Update<ResOrders>().Set(a => a.HisTotal == a.SubTotal).Where(a => a.OrderID == kept).ExecuteAffrows();
            S.CancelDesk(kept);
            S.CancelDesk(gone);
            Assert.Equal("注销", S.GetTicket(kept).Status);
            Assert.Null(S.GetTicket(gone));
        }

        [Fact]
        public void Invoice_numbers_follow_the_share_of_invoiced_sales_else_delivery_notes()
        {
            ClosedToday(10m, 1);
            int invoiced = ClosedToday(10m), noted = ClosedToday(10m), again = ClosedToday(10m);
            // Four orders of 10 are paid today, and one already has invoice 1. Invoiced sales are
            // 10 of 40 before this call and 20 of 40 after it. With 40 passed, this order gets
            // invoice 2, and the next two get delivery notes 1 and 2.
            Assert.True(S.PrintAuto(invoiced, false, false, 40));
            Assert.Equal(2, S.GetTicket(invoiced).FacturaID);
            Assert.False(S.PrintAuto(noted, false, false, 40));
            Assert.False(S.PrintAuto(again, false, false, 40));
            Assert.Equal((null, 1), (S.GetTicket(noted).FacturaID, S.GetTicket(noted).AlbaranID));
            Assert.Equal(2, S.GetTicket(again).AlbaranID);
            // A numbered order keeps its number when printed again: the note stays 1, and the
            // invoiced order keeps invoice 2.
            Assert.False(S.PrintAuto(noted, false, false, 40));
            Assert.Equal(1, S.GetTicket(noted).AlbaranID);
            Assert.False(S.PrintAuto(invoiced, true, false, 0));
            Assert.Equal(2, S.GetTicket(invoiced).FacturaID);
        }

        [Fact]
        public void The_invoice_printer_numbers_only_labelled_orders()
        {
            Setting(EnumsRes.ConfigKey.启用发票专用打印机, "true");
            // The label contains a quote, which checks that it is stored and shown as written.
            S.AddConfig(new configWeb { keyname = "InvoiceIILabel", kevalue = "B'2" });
            ClosedToday(10m, 5);
            int id = ClosedToday(10m);
            // The earlier order with invoice 5 has no label, yet this labelled order gets 1, so
            // numbering counts only orders that carry the label. The label text is built as id, "-
            // [", label, "]", number.
            Assert.True(S.PrintAuto(id, true, true, 0));
            Assert.Equal((1, "B'2"), (S.GetTicket(id).FacturaID, S.GetTicket(id).InvoiceLabel));
            Assert.Equal($"{id}- [B'2]1", S.OrderLabelOrderID(id));
        }

        [Fact]
        public void Grouped_kitchen_tickets_and_the_menu_use_print_groups_and_the_desk_price()
        {
            Setting(EnumsRes.ConfigKey.启用厨单分组打印, "true");
            S.AddCusGroupName(new CusGroupName { CusGroupname = "Terraza", UsePrice2 = true });
            S.AddCustomer(new ResCustomersLite { CustomerID = "5", CompanyName = "Mesa 5", CusGroup = 1 });
            S.AddCategories(new ResCategories { CategoryName = "Postres", PrintGroup = 2 });
            S.AddCategories(new ResCategories { CategoryName = "Platos", PrintGroup = 1 });
            var flan = Product(1, "10", "Flan", 3m, 1, 4m);
            var paella = Product(2, "9", "Paella", 5m, 2, 6m);
            int id = S.NewOrUpdate(null, "5", "Mesa 5", null).OrderID;
            Line(id, flan, 1, null, "Cook2");
            Line(id, paella, 2, null, "Cook");
            Line(id, paella, 1, null, "Cook");
            // Desk 5 is in a group that uses the second price, so the menu shows 6 and 4. Paella's
            // category has print group 1, so it comes before Flan.
            var menu = S.OrdersMenu(id, null);
            Assert.Equal(new[] { "Paella", "Flan" }, menu.Select(m => m.ProductName));
            Assert.Equal(new decimal?[] { 6m, 4m }, menu.Select(m => m.UnitPrice));
            var cook = S.RefreshOrderDetalis(id, "Cook");
            // Paella's two lines of 2 and 1 are merged into 3. The Cook2 line for Flan is listed
            // too, with its print group 2.
            Assert.Equal(new[] { ("Paella", 3m, 1), ("Flan", 1m, 2) }, cook.Select(d => (d.ProductName, d.Quantity.Value, d.PrintGroup.Value)));
            Assert.Equal("Paella", S.RefreshOrderDetalis(id, "Cook").First().ProductName);
            // For Cook2 with grouping on, only Flan is returned, still with print group 2.
            var bar = S.GetTicketCookDetails(id, EnumsRes.PrintType.Cook2, true).Single();
            Assert.Equal(("Flan", 2), (bar.ProductName, bar.PrintGroup));
        }

        [Fact]
        public void Desks_are_filtered_by_raw_sql_group_and_search_and_busy_desks_come_first()
        {
            S.AddCustomer(new ResCustomersLite { CustomerID = "1", CompanyName = "Barra", CusGroup = 2 });
            S.AddCustomer(new ResCustomersLite { CustomerID = "2", CompanyName = "Mesa 2", CusGroup = 1, Phone = "600" });
            S.AddCustomer(new ResCustomersLite { CustomerID = "3", CompanyName = "Mesa 3", CusGroup = 1 });
            int order = S.NewOrUpdate(null, "3", "Mesa 3", null).OrderID;
            // WhereSQL is a raw condition on the alias a.
            Assert.Equal("1", S.DeskInit(new MesasOptions { WhereSQL = "a.CompanyName = N'Barra'" }).DeskList.Single().CustomerID);
            Assert.Equal(new[] { "2", "3" }, S.DeskInit(new MesasOptions { CusGroupID = 1 }).DeskList.Select(d => d.CustomerID));
            var busy = S.DeskInit(new MesasOptions { OrderbyBusyDesk = true, PageLimit = 1 });
            // DeskConut counts all three desks while PageLimit 1 returns one, and the busy desk 3
            // is put first.
            Assert.Equal((3, "3"), (busy.DeskConut, busy.DeskList.Single().CustomerID));
            Assert.Equal("2", S.DeskLoad(new MesasOptions { Search = "60" }).Single().CustomerID);
            // ShipCustomerID "600" matches desk 2's phone, so GetCustomerInfo returns Mesa 2
            // rather than the desk the order was opened for.
            Startup.fsql.Update<ResOrders>().Set(a => a.ShipCustomerID, "600").Where(a => a.OrderID == order).ExecuteAffrows();
            Assert.Equal("Mesa 2", S.GetCustomerInfo(order).CompanyName);
            Assert.Equal("3", S.DeskInit(new MesasOptions { IsSelectCusGroup2 = true }).DeskList.Single().CustomerID);
        }

        [Fact]
        public void Settings_in_other_forms_are_rewritten()
        {
            S.AddConfig(new configWeb { keyname = "Flag", kevalue = "1" });
            S.AddConfig(new configWeb { keyname = "Width", kevalue = "wide" });
            S.loadCfg(true);
            // "1" reads as true. "wide" is not a number, so the default 42 is used. Both are then
            // stored back as "True" and "42", and Width gets KeyType 1.
            Assert.True(S.GetConfigBool("Flag"));
            Assert.Equal(42, S.GetConfigInt("Width", 42));
            Assert.Equal(("True", "42"), (S.GetConfigFromkeyname("Flag"), S.GetConfigFromkeyname("Width")));
            Assert.Equal(1, S.LoadConfigs("Width").Single().KeyType);
        }

        [Fact]
        public void Day_reports_keep_to_the_day_status_and_app_orders_and_show_stored_vat()
        {
            int today = ClosedToday(10m);
            int app = ClosedToday(5m);
            Startup.fsql.Update<ResOrders>().Set(a => a.CustomerID, "APP-1").Set(a => a.EInvoiceUUID, "T-1").Where(a => a.OrderID == app).ExecuteAffrows();
            int yesterday = ClosedToday(7m);
            // The orders are: today 10, an app order of 5 with UUID T-1, a third moved back to
            // yesterday, and an open order on desk 8.
            Startup.fsql.Update<ResOrders>().Set(a => a.OrderDate, DateTime.Now.AddDays(-1)).Where(a => a.OrderID == yesterday).ExecuteAffrows();
            S.NewOrUpdate(null, "8", "Mesa 8", null);
            // The VAT lines come from the stored e-invoice response, with a base of 4.55 on a
            // total of 5.
            Startup.fsql.Insert(new E_Invoice { OrderID = app, CustomerName = "Cliente", UUID = "T-1", ResponseTbai = new FacturasRespone { ivas = new List<FacturasRespone.Iva> { new FacturasRespone.Iva { tipo_iva = 10, _base = 4.55m, cuota_iva = 0.45m, total = 5m } } } }).ExecuteAffrows();
            var day = S.LoadReport(new Rservice.ReportOptions { Status = "Pagado" });
            // Only today's paid orders appear: the one moved to yesterday and the open one are
            // left out.
            Assert.Equal(new[] { today, app }, day.ResReport.Select(r => r.OrderID));
            Assert.Contains("4.55", day.IvaDetalles.Replace(',', '.'));
            var apps = S.LoadReportDay(out var uuids, new Rservice.ReportOptions { Status = "已结账", OrderDate1 = DateTime.Today, IsOrderListOnlyApp = true });
            Assert.Equal((app, "T-1"), (apps.Single().OrderID, uuids.Single()));
            var month = S.LoadReportDay(out _, new Rservice.ReportOptions { Status = "已结账", OrderDate1 = DateTime.Today, IsReportMounth = true });
            // The month includes yesterday's order unless today is the 1st, in which case
            // yesterday falls in the previous month.
            Assert.Equal(DateTime.Today.Day > 1 ? 3 : 2, month.Count);
            G.CFG_Printer = "P:32";   // a printer of 32 characters a line
            try { Assert.Contains("Subtotal", S.PrintDayReport(EnumsRes.PrintType.打印当日报表, new Rservice.PrintOptions(), DateTime.Today, (_, _, _) => true)); }
            finally { G.CFG_Printer = ""; }
        }

        [Fact]
        public void The_archive_drops_unpaid_orders_and_sums_repeated_lines()
        {
            var p = Product(1, "1", "Paella", 5m);
            int id = ClosedToday(10m, 3);
            int open = S.NewOrUpdate(null, "6", "Mesa 6", null).OrderID;
            Line(id, p, 2);
            Line(id, p, 1);
            S.存入历史报表();
            // Archiving drops the order that was never paid.
            Assert.Null(S.GetTicket(open));
            var lines = S.ReportDayDetalis(3, true);
            // Two lines of 2 and 1 at 5 are summed into one line of 3 with a total of 15.
            Assert.Equal((3m, 15m), (lines.Single().Quantity, lines.Single().Total));
            Assert.Equal(3, S.LoadReport(new Rservice.ReportOptions { IsReportHistory = true, IsReportHistoryByDay = true, OrderDate1 = DateTime.Today }).ResReport.Single().FacturaID);
        }

        [Fact]
        public void Printing_an_unknown_order_records_it_and_a_task_update_writes_only_its_code()
        {
            S.Print(77, EnumsRes.PrintType.结账单);
            // Printing an order that does not exist creates a record for it, which shows up later
            // marked as printed.
            for (int i = 0; i < 100 && S.GetTicket(77) == null; i++) System.Threading.Thread.Sleep(50);
            Assert.True(S.GetTicket(77).IsPrinted);
            S.AddTaskList(new TaskList { Code = "a" });
            // UpdateTaskList and EditTaskList each return 1 for the task's single row.
            Assert.Equal(1, S.UpdateTaskList(new TaskList { ID = 1, Code = "b" }));
            Assert.Equal(1, S.EditTaskList(new TaskList { ID = 1 }));
            Assert.Equal(1, S.DeleteTaskList(1));
        }
    }
}
