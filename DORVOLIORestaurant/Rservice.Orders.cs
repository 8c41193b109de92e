/*
 * Handles restaurant orders through the shared FreeSql instance `Startup.fsql`: archiving settled
 * orders into history tables, computing and storing order totals, clearing tables, listing order
 * lines for kitchen tickets, listing the menu with per-order quantities, creating orders and
 * running automatic printing. `NewOrUpdate` either inserts a new order row or loads its lines
 * through `RefreshOrderDetalis`, then builds the menu with `OrdersMenu` and calls `OrderTotal`,
 * which writes `SubTotal` back. `RecordHisTotal` picks between `CancelDesk` and `OrderTotal` by
 * whether the order has any lines. `PrintAuto` collects customer info and ticket actions, then
 * prints kitchen and pass tickets, or the settlement ticket when there are no actions.
 * `G.Global_LastOrderID` is shared state: `NewOrUpdate` sets it when it creates an order, and
 * `CancelDesk` clears it.
 */
using DORVOLIO.Models.Dto;
using DORVOLIO.Models.Restaurant;
using DORVOLIO.Services;
using Newtonsoft.Json;
using FreeSql;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.Linq;
using System.Security.Cryptography;
using System.Threading.Tasks;
using static DORVOLIO.Restaurant.EnumsRes;

namespace DORVOLIO.Restaurant
{
    public partial class Rservice
    {
        public void 存入历史报表()
        {
            // Every order whose Status is not "已结账" is deleted first. Both history inserts join or
            // select from Orders, so only settled orders that remain get archived. Only ResOrders
            // rows are deleted here; their detail rows are left.
            Startup.fsql.Delete<ResOrders>().Where(a => a.Status != "已结账").ExecuteAffrows();
            string T_sql;
            // Only the highest OrderID per FacturaID is archived, and only when it has a
            // CustomerID and FacturaID > 0. Lines sharing product, code, price, name and discount
            // collapse into one row with summed Quantity. Example: two rows of one product at
            // price 5 with quantities 2 and 1 become one history row with Quantity 3.
            T_sql = @"INSERT INTO Orders_hitory_Details
            (OrderID, UserCode, UnitPrice, Quantity, ProductName, Discount)
SELECT TOP(100) PERCENT Orders.FacturaID, [Order Details].UserCode, [Order Details].UnitPrice, SUM([Order Details].Quantity) 
                AS Quantity, [Order Details].ProductName, [Order Details].Discount
FROM[Order Details] INNER JOIN
                Orders ON[Order Details].OrderID = Orders.OrderID
WHERE(Orders.FacturaID <> 0) AND(Orders.CustomerID IS NOT NULL) and Orders.OrderID in (select max(OrderID) as OrderID from Orders WHERE   (CustomerID IS NOT NULL) AND(FacturaID > 0) group by FacturaID )
GROUP BY[Order Details].OrderID, [Order Details].ProductID, [Order Details].UnitPrice, [Order Details].UserCode, 
                [Order Details].ProductName, [Order Details].Discount, Orders.FacturaID
ORDER BY[Order Details].OrderID, [Order Details].ProductID";
            Startup.fsql.Ado.ExecuteNonQuery(T_sql);
            // The same column list feeds both the INSERT and the SELECT, so the columns line up by
            // position. A new column must exist in both Orders and Orders_hitory.
            var columns = @"OrderID, CustomerID, OrderDate, OrderTime, FacturaID, RequiredDate, ShippedDate, Remark, SubTotal, PayMode,Cash, VISA, PayOthers, Body, Vouchers, txtInvoice,EInvoiceUUID,EInvoiceNote,EInvoiceNumber";
            T_sql = $@"INSERT INTO Orders_hitory({columns})
SELECT {columns}
FROM Orders
WHERE OrderID in (select max(OrderID) as OrderID from Orders WHERE   (CustomerID IS NOT NULL) AND(FacturaID > 0) group by FacturaID ); ";
            Startup.fsql.Ado.ExecuteNonQuery(T_sql);
        }
        /// <summary>
        /// A null Discount column reads as 0. `OrderTotal` subtracts this value as an amount.
        /// </summary>
        public decimal OrderDiscount(int orderID) => Startup.fsql.Select<ResOrders>().Where(a => a.OrderID == orderID).First(a => a.Discount ?? 0).ToDecimal();
        /// <summary>
        /// A null Body reads as 1.
        /// </summary>
        public int OrderBody(int orderID) => Startup.fsql.Select<ResOrders>().Where(a => a.OrderID == orderID).First(a => a.Body ?? 1);
        /// <summary>
        /// Example: orderID 123, InvoiceLabel "A", FacturaID 45 gives "123- [A]45". With both nulls
        /// it gives "123-".
        /// </summary>
        public string OrderLabelOrderID(int orderID) => Startup.fsql.Select<ResOrders>().Where(a => a.OrderID == orderID).First(a => Convert.ToString(orderID) + "-" + (a.InvoiceLabel == null ? "" : " [" + a.InvoiceLabel + "]") + (a.FacturaID == null ? "" : Convert.ToString(a.FacturaID)));

        /// <summary>
        /// Counts detail rows, not quantities. `RecordHisTotal` uses a zero here to decide to
        /// cancel the order.
        /// </summary>
        public long OrderDetailsCount(int orderID) => Startup.fsql.Select<ResOrderDetails>().Where(a => a.OrderID == orderID).Count();
        /// <summary>
        /// 统计点菜数量
        /// </summary>
        /// <param name="orderID"></param>
        /// <param name="userCode"></param>
        /// <returns></returns>
        public decimal OrderDetailsQuantityTotal(int orderID, string userCode) => Startup.fsql.Select<ResOrderDetails>().Where(a => a.OrderID == orderID && a.UserCode == userCode).Sum(a => a.Quantity);
        /// <summary>
        /// Unlike `OrderDetailsQuantityTotal` above, this counts matching rows and ignores their
        /// quantities, though it returns decimal.
        /// </summary>
        public decimal OrderDetailsCount(int orderID, string userCode) => Startup.fsql.Select<ResOrderDetails>().Where(a => a.OrderID == orderID && a.UserCode == userCode).Count();
        public decimal OrderTotal(int orderID, bool update = true)
        {
            // The result can go negative when the order-level discount exceeds the discounted line
            // sum.
            decimal total = 0;
            var disc = OrderDiscount(orderID);
            // A null line Discount counts as 0% and a null Quantity as 0. The order-level
            // discount is then subtracted once as an amount. Example: price 5, quantity 3,
            // line discount 10 gives 0.9 × 5 × 3 = 13.5; an order discount of 2 leaves 11.5.
            // A query that throws leaves SubTotal as it was.
            total = Startup.fsql.Select<ResOrderDetails>().Where(a => a.OrderID == orderID)
            .Sum(g => (100 - (g.Discount == null ? 0 : (decimal)g.Discount)) / 100 * (g.UnitPrice) * (g.Quantity ?? 0)) - disc;
            // With `update` true (the default), the computed value overwrites `SubTotal` on every
            // call. `NewOrUpdate` and `RecordHisTotal` rely on this.
            if (update) Startup.fsql.Update<ResOrders>().Set(a => a.SubTotal, total).Where(a => a.OrderID == orderID).ExecuteAffrows();
            return total;
        }
        public void RecordHisTotal(int orderID)
        {
            // An order with no detail rows is removed or voided through `CancelDesk`. Otherwise
            // its stored `SubTotal` is recomputed.
            if (OrderDetailsCount(orderID) == 0)
            {
                CancelDesk(orderID);
            }
            else
            {
                OrderTotal(orderID);
            }
        }
        public void CancelDesk(int orderID)
        {
            // With `一键清台需记录历史` on, an order that has a non-null HisTotal is kept and its Status is
            // set to "注销", leaving its lines in place. In every other case, the order row and all
            // its detail rows are deleted.
            if (GetConfigBool(ConfigKey.一键清台需记录历史))
            {
                if (Startup.fsql.Select<ResOrders>().Where(a => a.OrderID == orderID).First(a => a.HisTotal) != null)
                    Startup.fsql.Update<ResOrders>().Set(a => a.Status, "注销").Where(a => a.OrderID == orderID).ExecuteAffrows();
                else
                {
                    Startup.fsql.Delete<ResOrders>().Where(a => a.OrderID == orderID).ExecuteAffrows();
                    Startup.fsql.Delete<ResOrderDetails>().Where(a => a.OrderID == orderID).ExecuteAffrows();
                }
            }
            else
            {
                Startup.fsql.Delete<ResOrders>().Where(a => a.OrderID == orderID).ExecuteAffrows();
                Startup.fsql.Delete<ResOrderDetails>().Where(a => a.OrderID == orderID).ExecuteAffrows();
            }
            // Reached on every branch, so the last-order marker set by `NewOrUpdate` is always
            // cleared.
            G.Global_LastOrderID = "";
        }
        //订单检料
        public List<ResOrdersDto> RefreshOrderDetalis(int orderID, string prntype = null)
        {
            // If prntype is null, Quantity is summed with no Action filter. "Cook" matches any
            // Action starting with @prntype; any other value must equal Action exactly. Both
            // non-null cases sum PrnQty instead. HAVING still tests SUM(Quantity), so a group
            // whose ordered quantity nets to zero drops out even when PrnQty is reported.
            string sql_wh = "";
            string tran_qty = "Quantity";
            if (prntype != null && prntype == "Cook")
            {
                sql_wh = @" and [Action] like @prntype + '%'";
                tran_qty = "PrnQty";
            }
            else if (prntype != null)
            {
                sql_wh = @" and [Action]=@prntype";
                tran_qty = "PrnQty";
            }


            // The right outer joins keep detail lines whose product or category row is missing;
            // their PrintGroup comes back null.
            if (GetConfigBool(ConfigKey.启用厨单分组打印))
            {

                string T_sql = $@"
SELECT   
    SUM([Order Details].{tran_qty}) AS Quantity, 
    [Order Details].UserCode, 
    [Order Details].Remark, 
    [Order Details].Action, 
    [Order Details].ProductName, 
    [Order Details].UnitPrice, 
    SUM([Order Details].PrnQty) AS PrnQty,
    Categories.PrintGroup 
FROM Categories RIGHT OUTER JOIN
    Products ON Categories.CategoryID = Products.CategoryID RIGHT OUTER JOIN
    [Order Details] ON Products.ProductID = [Order Details].ProductID
WHERE(OrderID = {orderID}) {sql_wh} 
GROUP BY Categories.PrintGroup,[Order Details].UserCode, [Order Details].Remark, [Order Details].Action, [Order Details].ProductName, [Order Details].UnitPrice
HAVING(SUM([Order Details].Quantity) <> 0)";
                // Sorting by code length before code puts shorter codes first. Example: "10", "9",
                // "2" come out as "2", "9", "10". Lines are grouped by PrintGroup first.
                return Startup.fsql.Select<ResOrdersDto>().WithSql(T_sql, new { prntype }).OrderBy(a => a.PrintGroup).OrderBy(a => a.UserCode.Length).OrderBy(a => a.UserCode).ToList();
            }
            else
            {

                // Without grouped printing, PrintGroup is the constant 0 and only the code
                // ordering applies.
                string T_sql = $@"
SELECT  
    SUM({tran_qty}) AS Quantity, 
    UserCode, 
    Remark, 
    Action, 
    ProductName, 
    UnitPrice, 
    SUM(PrnQty) AS PrnQty, 
    0 AS PrintGroup 
FROM[Order Details] 
WHERE(OrderID = {orderID}) {sql_wh} 
    GROUP BY UserCode, Remark, Action, ProductName, UnitPrice
HAVING(SUM(Quantity) <> 0)";
                return Startup.fsql.Select<ResOrdersDto>().WithSql(T_sql, new { prntype }).OrderBy(a => a.UserCode.Length).OrderBy(a => a.UserCode).ToList();
            }
        }
        /// <summary>
        /// 取加载菜单
        /// </summary>
        /// <returns>*</returns>
        public List<ResOrdersMenu> OrdersMenu(int? orderID, int? categoryID)
        {
            // Without an orderID, every product is listed, optionally limited to one category,
            // with null Quantity, Remark and action. With an orderID, the whole query below
            // replaces this one.
            string sql_wh = "";
            if (categoryID.HasValue)
                sql_wh = $" where CategoryID={categoryID}";
            // `prgroup` adds PrintGroup to the GROUP BY of the order query only.
            // `printGroupColumn` selects either the real column or null.
            string prgroup = GetConfigBool(ConfigKey.启用厨单分组打印) ? "Categories.PrintGroup," : "";
            string printGroupColumn = GetConfigBool(ConfigKey.启用厨单分组打印) ? "Categories.PrintGroup" : "null";

            string T_sql = $@"SELECT 
    Products.ProductID,
    Products.UserCode,
    Products.ProductName,
    Products.ProductName2,
    Products.UnitPrice,
    Products.CategoryID,
    Products.Step,
    Products.limitQty,
    Products.Color,
    null as Quantity,
    null as Remark,
    null as [action], 
    CAST(Products.Picture AS varchar(MAX)) AS Picture,
    Categories.CategoryName,
    {printGroupColumn} as PrintGroup 
FROM Products " +
                 "  LEFT OUTER JOIN" +
                 "  Categories ON Products.CategoryID = Categories.CategoryID " + sql_wh;
            if (orderID.HasValue)
            {
                // Yields the column name 'UnitPrice2' when the order's customer belongs to a group
                // with a nonzero UsePrice2, and 'UnitPrice' otherwise. The name is spliced into
                // the query as `Products.{priceColumn}`.
                string priceColumn = $@"SELECT 
case when CusGroupName.UsePrice2 is null or CusGroupName.UsePrice2=0 
    then 'UnitPrice' 
    else 'UnitPrice2' end 
    as isUsePrice2 
FROM Customers INNER JOIN
    CusGroupName ON Customers.CusGroup = CusGroupName.CusGroupID 
where Customers.CustomerID = (select CustomerID from Orders where OrderID ={orderID})";

                priceColumn = SQL_quiry1(priceColumn);

                // When `SQL_quiry1` returns null or an empty string, for example because no
                // customer or group row matched, the standard price column is used.
                if (priceColumn == null || priceColumn.Length == 0)
                    priceColumn = "UnitPrice";
                // In order mode the category filter is cleared, so `CategoryID` has no effect and
                // all products are listed.
                sql_wh = "";
                string olj = " LEFT OUTER JOIN ";
                // The derived table groups the order's lines by UserCode, Remark and action. A
                // product ordered with two different remarks therefore appears twice, and products
                // not on the order appear once with null Quantity.
                T_sql = $@"SELECT 
    Products.ProductID,
    Products.UserCode, 
    Products.ProductName, 
    Products.ProductName2, 
    Products.{priceColumn} as UnitPrice, 
    Products.CategoryID, 
    Products.Step, 
    Products.limitQty, 
    derivedtbl_1.Quantity AS Quantity,
    derivedtbl_1.Remark,
    derivedtbl_1.[action], 
    CAST(Products.Picture AS varchar(MAX)) AS Picture, 
    Products.Color,
    Categories.CategoryName,
    {printGroupColumn} as PrintGroup  
FROM Products LEFT OUTER JOIN
    Categories ON Products.CategoryID = Categories.CategoryID {olj}
    (SELECT top(100) percent SUM(Quantity) AS Quantity, UserCode, Remark ,[action]
        FROM[Order Details]
        WHERE(OrderID ={orderID})  
        GROUP BY UserCode,Remark,[action]) AS derivedtbl_1 ON derivedtbl_1.UserCode = Products.UserCode
        {sql_wh}
        GROUP BY {prgroup}
        Products.UserCode, 
        Products.ProductName, 
        Products.ProductName2,
        Products.{priceColumn}, 
        Products.ProductID, 
        Products.CategoryID, 
        Products.Step,
        Products.limitQty, 
        derivedtbl_1.Quantity, 
        derivedtbl_1.Remark, 
        derivedtbl_1.[action],
        CAST(Products.Picture AS varchar(MAX)),
        Products.Color,
        Categories.CategoryName";
            }
            // Sort keys apply in order: PrintGroup (only with grouped printing), then CategoryID
            // (unless `菜单编码分组排序` is on), then code length, then code.
            return Startup.fsql.Select<ResOrdersMenu>().WithSql(T_sql).OrderByIf(GetConfigBool(ConfigKey.启用厨单分组打印), a => a.PrintGroup).OrderByIf(!GetConfigBool(ConfigKey.菜单编码分组排序), a => a.CategoryID).OrderBy(a => a.UserCode.Length).OrderBy(a => a.UserCode).ToList();
        }
        /// <summary>
        /// 取客户信息
        /// </summary>
        /// <returns></returns>
        public ResCustomersLite GetCustomerInfo(int orderID)
        {
            // A non-blank ShipCustomerID is matched against customer Phone. Otherwise the order's
            // CustomerID is matched.
            var id = Startup.fsql.Select<ResOrders>().Where(a => a.OrderID == orderID).ToList(a => new { a.ShipCustomerID, a.CustomerID }).FirstOrDefault();
            return Startup.fsql.Select<ResCustomersLite>().WhereIf(!string.IsNullOrWhiteSpace(id.ShipCustomerID), a => a.Phone == id.ShipCustomerID).WhereIf(string.IsNullOrWhiteSpace(id.ShipCustomerID), a => a.CustomerID == id.CustomerID).ToOne();
        }
        /// <summary>
        /// 订单新建或更新
        /// </summary>
        /// <param name="orderID"></param>
        /// <param name="customerID"></param>
        /// <param name="customerName"></param>
        /// <param name="CategoryID"></param>
        /// <returns></returns>
        public NewOrdersPack NewOrUpdate(int? orderID, string customerID, string customerName, int? CategoryID)
        {
            List<ResOrdersDto> OrderDetalis = null;
            // A null or zero orderID creates a new order whose ID is the current maximum plus one.
            // When the table has no orders, the ID is the six-digit yyMMdd stamp × 100 + 1; a
            // stamp of 123456 would give 12345601.
            if (!orderID.HasValue || orderID == 0)
            {
                Debug.WriteLine($"验证 orderID {orderID}");
                orderID = Startup.fsql.Select<ResOrders>().Max(a => a.OrderID);
                if (!orderID.HasValue || orderID == 0)
                {
                    orderID = Convert.ToInt32(DateTime.Now.ToString("yyMMdd")) * 100 + 1;
                    Debug.WriteLine($"取 orderID {orderID}");
                }
                else
                {
                    orderID = orderID + 1;
                    Debug.WriteLine($"orderID++ {orderID}");

                }
                // The customer name is stored in ShipCity. `OrderDetalis` stays null for a new
                // order, so callers get lines only for existing orders.
                var p = Startup.fsql.Insert<ResOrders>().AppendData(new ResOrders
                {
                    OrderID = orderID.Value,
                    Status = "服务中",
                    TaxInclude = true,
                    ShipCity = customerName,
                    CustomerID = customerID

                }).ExecuteAffrows();
                Debug.WriteLine($"插入执行结果{p}, orderID {orderID}");
                G.Global_LastOrderID = orderID.ToString();
            }
            else
            {
                // Lines of an existing order are loaded unfiltered (prntype null), summing
                // Quantity.
                OrderDetalis = RefreshOrderDetalis(orderID.Value);
            }
            // Both paths end by building the menu and recomputing the total, which also writes
            // `SubTotal`.
            var lr_Orders = OrdersMenu(orderID.Value, CategoryID);
            var LastWithTax = OrderTotal(orderID.Value);
            return new NewOrdersPack
            {
                OrderID = orderID.Value,
                OrdersMenu = lr_Orders,
                OrderDetalis = OrderDetalis,
                Total = LastWithTax,
            };
        }
        /// <summary>
        /// Turns a character code into a one-character string, for example 65 into "A".
        /// </summary>
        public static string Chr(int AsciiCode) => Convert.ToChar(AsciiCode).ToString();
        /// <summary>
        /// 按预定打印方式操作按钮
        /// </summary>
        /// <param name="SQL_OrderID"></param>
        /// <param name="ticket_txt"></param>
        /// <param name="somethins"></param>
        /// <param name="打印预览"></param>
        /// <param name="onRefresh"></param>
        public async Task<string> PrintAuto(int SQL_OrderID, string ticket_txt, PrintOptions somethins, Func<string, string, string, bool> 打印预览, Action<int> onRefresh)
        {
            // Each ticket action's output from `PrintoneBig` is appended to `ticket_txt`. Any
            // action at all marks the call as printed, which later skips the settlement ticket.
            somethins.CustomerInfo = GetCustomerInfo(SQL_OrderID);
            //自动打印
            var res = GetTicketActions(SQL_OrderID);
            bool is_print = false;
            foreach (var action in res)
            {
                ticket_txt += PrintoneBig(action.ToPrintTypeEnum(), somethins, 打印预览);
                is_print = true;
            }
            if (GetConfigBool(ConfigKey.启用厨单打印) && !string.IsNullOrWhiteSpace(ticket_txt))
            {
                // The copy to the pass printer is skipped only when `仅打印一个类型的厨单` is on and there
                // is exactly one action whose printer is already the pass printer. That avoids
                // printing the same ticket there twice.
                if (!(GetConfigBool(ConfigKey.仅打印一个类型的厨单) && res.Any() && res.Count == 1 && (ConventPrinterName(res[0].ToPrintTypeEnum()) == GetConfig(ConfigKey.出菜口打印机名))))
                {
                    // The ticket is sent to the pass printer on port "9100" only when the preview
                    // callback returns false.
                    if (!打印预览(ticket_txt, "厨单复制到出菜口", null))
                    {
                        Printer_ESC_POS.PrnTicket(this, null, null, null, null, ticket_txt, GetConfig(ConfigKey.出菜口打印机名), "9100", false, false, GetConfigBool(ConfigKey.出菜口打印语言方向中文), 1, "厨单复制到出菜口");
                    }
                }
            }
            // With no ticket actions, `ticket_txt` is replaced, not appended to, by the 结账单 output
            // of `Printone`. `onRefresh` then runs in every case.
            if (!is_print) ticket_txt = await Printone(SQL_OrderID, PrintType.结账单, somethins, false, 打印预览);
            onRefresh?.Invoke(SQL_OrderID);
            return ticket_txt;
        }
    }
}
