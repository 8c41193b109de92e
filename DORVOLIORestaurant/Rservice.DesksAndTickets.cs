/*
 * Reads and writes desk (customer) rows, orders and order lines through Startup.fsql. DeskInit
 * loads open orders and desks in two queries, then copies each order's fields onto the desk with
 * the same CustomerID in memory before filtering, sorting and paging. The ticket methods load an
 * order, its lines or its printable lines for one print type, and their archived copies. The 单据税率
 * overloads turn lines into a VAT summary text.
 */
using FreeSql;
using FreeSql.DataAnnotations;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Linq;

namespace DORVOLIO.Restaurant
{
    public partial class Rservice
    {
        /// <summary>
        /// If two open orders share a CustomerID, the later one in openOrders overwrites the
        /// earlier on the desk.
        /// </summary>
        public DeskRes DeskInit(MesasOptions _reportOptions)
        {
            // The projection keeps only the fields that are copied onto desks below.
            var openOrders = Startup.fsql.Select<DORVOLIO.Models.Restaurant.ResOrders>()
                            .WhereIf(!_reportOptions.IsSelectCusGroup2, a => a.Status != "注销" && a.Status != "已结账")
                            .WhereIf(_reportOptions.IsSelectCusGroup2, a => a.Status != "注销" && a.Status != "已结账")
                            .Select(a => new { a.CustomerID, a.Status, a.OrderID, a.RequiredDate, a.ShipType, a.SubTotal, a.ShipCustomerID }).ToList();
            // WhereSQL is added as a raw condition when it is not blank. The three OrderBy calls
            // add sort columns in turn: CusGroup, then ID length, then ID, so desk "9" sorts
            // before "10".
            var deskQuery = Startup.fsql.Select<DORVOLIO.Models.Restaurant.ResCustomersDto>()
                .Include(a => a.groupName)
                .WhereIf(!string.IsNullOrWhiteSpace(_reportOptions.WhereSQL), _reportOptions.WhereSQL)
                .WhereIf(!string.IsNullOrWhiteSpace(_reportOptions.Search), a => a.CompanyName.Contains(_reportOptions.Search) || a.Phone.Contains(_reportOptions.Search))
                .WhereIf(_reportOptions.CusGroupID != null, a => a.CusGroup == _reportOptions.CusGroupID)
                .OrderBy(a => a.CusGroup).OrderBy(a => (a.CustomerID.Length)).OrderBy(a => (a.CustomerID));

            List<DORVOLIO.Models.Restaurant.ResCustomersDto> desks = deskQuery.ToList();
            foreach (var order in openOrders.Where(a => a.CustomerID != null))
            {

                // This is a linear search of the desk list for each order.
                var desk = desks.FirstOrDefault(a => a.CustomerID == order.CustomerID);
                if (desk != null)
                {
                    desk.Status = order.Status;
                    desk.OrderID = order.OrderID;
                    desk.RequiredDate = order.RequiredDate;
                    desk.ShipType = order.ShipType;
                    desk.SubTotal = order.SubTotal ?? 0;
                    desk.ShipCustomerID = order.ShipCustomerID;
                    // Built from the desk's own contact fields, not from the ship customer.
                    desk.ShipCustomerInfo = desk.CompanyName + Environment.NewLine + desk.Phone + Environment.NewLine + desk.Address + ", " + desk.City;
                    if (!string.IsNullOrWhiteSpace(order.ShipCustomerID))
                        desk.ShipCustomerStr = order.ShipCustomerID + " (" + desk.CompanyName + ")";
                }
            }
            // ShipCustomerID becomes a display marker here: blank stays "", anything else becomes
            // "* " plus CompanyName. The filter below then keeps only the desks with a marker.
            desks.ForEach(a => a.ShipCustomerID = string.IsNullOrWhiteSpace(a.ShipCustomerID) ? "" : "* " + a.CompanyName);
            if (_reportOptions.IsSelectCusGroup2)
                desks = desks.Where(a => !string.IsNullOrEmpty(a.ShipCustomerID)).ToList();
            // Sorting by Status happens before Take. When a page limit cuts rows, desks with the
            // highest Status strings are kept first. Desks with a null Status sort last.
            if (_reportOptions.OrderbyBusyDesk || (_reportOptions.PageLimit != null && desks.Count > _reportOptions.PageLimit))
                desks = desks.OrderByDescending(a => a.Status).ToList();
            // The count is taken before paging, so DeskConut is the total. With 50 desks and
            // PageLimit 20, 20 rows come back with a count of 50.
            int deskCount = desks.Count();
            if (_reportOptions.PageLimit != null)
                desks = desks.Take((int)_reportOptions.PageLimit).ToList();

            return new DeskRes
            {
                DeskList = desks,
                DeskConut = deskCount,
            };
        }
        /// <summary>
        /// Inserts 1000 customers numbered from the current row count plus one. With 120 rows, the
        /// IDs run "121" to "1120" and the phones 888800121 to 888801120. Username, password and
        /// CustomerID are all the ID. Returns the number of inserted rows.
        /// </summary>
        public int TestAddCustomers()
        {
            long firstNumber = Startup.fsql.Select<DORVOLIO.Models.Restaurant.ResCustomersLite>().Count() + 1;
            List<DORVOLIO.Models.Restaurant.ResCustomersLite> customers = new List<DORVOLIO.Models.Restaurant.ResCustomersLite>();
            for (var i = 0; i < 1000; i++)
            {
                string id = (Convert.ToInt32(firstNumber) + i).ToString();
                string phone = (888800000 + Convert.ToInt32(firstNumber) + i).ToString();
                DORVOLIO.Models.Restaurant.ResCustomersLite customer = new DORVOLIO.Models.Restaurant.ResCustomersLite
                {
                    username = id,
                    password = id,
                    CustomerID = id,
                    CompanyName = phone,
                    Address = "",
                    City = "",
                    PostalCode = "",
                    Phone = phone,
                    CusGroup = 2,
                    TaxNumber = "",
                    Color = "White"
                };
                customers.Add(customer);
            }
            return Startup.fsql.Insert(customers).ExecuteAffrows();
        }
        public long DeleteCustomer(string CustomerID) => Startup.fsql.Delete<DORVOLIO.Models.Restaurant.ResCustomersLite>().Where(a => a.CustomerID == CustomerID).ExecuteAffrows();
        public long AddCustomer(DORVOLIO.Models.Restaurant.ResCustomersLite item) => Startup.fsql.Insert(item).ExecuteAffrows();
        /// <summary>
        /// Updates every column from item by the entity's primary key, except username and
        /// password.
        /// </summary>
        public long EditCustomer(DORVOLIO.Models.Restaurant.ResCustomersLite item) => Startup.fsql.Update<DORVOLIO.Models.Restaurant.ResCustomersLite>()
            .SetSource(item).IgnoreColumns(a => new { a.username, a.password }).ExecuteAffrows();

        public DORVOLIO.Models.Dto.ResReportFull LoadOrder(OrdersOptions _reportOptions = null)
        {
            return null;
        }
        public DORVOLIO.Models.Restaurant.ResOrders GetTicket(int prnOrderID)
        {
            // First gives null when no order has this ID.
            return Startup.fsql.Select<DORVOLIO.Models.Restaurant.ResOrders>().Where(a => a.OrderID == prnOrderID).First();
        }
        public List<DORVOLIO.Models.Restaurant.ResOrderDetails> GetTicketDetails(int prnOrderID)
        {
            // Length then code, so UserCode "2" comes before "10".
            var dt = Startup.fsql.Select<DORVOLIO.Models.Restaurant.ResOrderDetails>().Where(a => a.OrderID == prnOrderID).OrderBy(a => (a.UserCode.Length)).OrderBy(a => (a.UserCode)).ToList();
            dt.ForEach(a =>
            {
                if (!string.IsNullOrWhiteSpace(a.Remark))
                {
                    // A remark is appended after "#": "Pizza" with remark "sin queso" becomes
                    // "Pizza#sin queso".
                    a.ProductName += "#" + a.Remark;
                }
                a.Quantity = (a.Quantity ?? 0);

                // A missing tax rate is taken as 0.10, i.e. 10%.
                a.Tax = a.Tax ?? 0.10F;
            });
            return dt;
        }

        public List<string> GetTicketActions(int prnOrderID)
        {
            // Returns the distinct non-empty Action values of the order's lines, one per group.
            return Startup.fsql.Select<DORVOLIO.Models.Restaurant.ResOrderDetails>().Where(a => a.OrderID == prnOrderID && a.Action != "").GroupBy(a => a.Action).Having(a => a.Count() > 0).ToList(a => a.Key);
        }

        public List<DORVOLIO.Models.Dto.TicketCookDetails> GetTicketCookDetails(int prnOrderID, DORVOLIO.Restaurant.EnumsRes.PrintType prntype, bool userPrintGroup)
        {
            // The Action column is compared with the enum member's name, so the two must be
            // spelled alike.
            string prntypestr = prntype.ToString();
            // The joins to product and category give the sort columns. With userPrintGroup, the
            // product's Option2 comes first in ascending order, then Category.PrintGroup, then
            // UserCode by length and value.
            var dt = Startup.fsql.Select<DORVOLIO.Models.Restaurant.ResOrderDetails>().RightJoin(a => a.ProductsLite.ProductID == a.ProductID).RightJoin(a => a.Category.CategoryID == a.ProductsLite.CategoryID)
                         .Include(a => a.ProductsLite)
                         .Where(a => a.OrderID == prnOrderID)
                         .WhereIf(prntype != EnumsRes.PrintType.不限, a => a.Action == prntypestr)
                        .OrderByIf(userPrintGroup, a => (a.ProductsLite.Option2), false)
                         .OrderBy(a => (a.Category.PrintGroup))
                         .OrderBy(a => (a.UserCode.Length))
                         .OrderBy(a => (a.UserCode))
                        .ToList<DORVOLIO.Models.Dto.TicketCookDetails>();
            dt.ForEach(a =>
            {
                if (!string.IsNullOrWhiteSpace(a.Remark))
                {
                    a.ProductName += "#" + a.Remark;
                }
                if (!string.IsNullOrWhiteSpace(a.Action))
                {
                    if (a.Action == "cook" && a.Action == "bar")
                    {
                        a.ProductName += a.Action;
                    }
                }
                a.Quantity = (a.Quantity ?? 0);
                a.Option2 = (a.Option2 ?? 0);
                // For a specific print type, the ticket shows PrnQty, with null as 0, in place of
                // the ordered Quantity.
                if (prntype != EnumsRes.PrintType.不限)
                {
                    a.Quantity = a.PrnQty ?? 0;
                }
            });

            return dt;
        }
        public DORVOLIO.Models.Restaurant.Orders_hitory GetTicketHitory(int prnOrderID)
        {
            // The archived order is matched on FacturaID. Its lines below are matched on OrderID.
            return Startup.fsql.Select<DORVOLIO.Models.Restaurant.Orders_hitory>().Where(a => a.FacturaID == prnOrderID).First();
        }
        public List<DORVOLIO.Models.Restaurant.Orders_hitory_Details> GetTicketDetailsHitory(int prnOrderID)
        {
            return Startup.fsql.Select<DORVOLIO.Models.Restaurant.Orders_hitory_Details>().Where(a => a.OrderID == prnOrderID).OrderBy(a => (a.UserCode.Length)).OrderBy(a => (a.UserCode)).ToList();
        }

        /// <summary>
        /// Adds quantity to UnitsOnOrder in one UPDATE, with null counted as 0, so a negative
        /// quantity subtracts. Being async void, it cannot be awaited by callers.
        /// </summary>
        public async void 结账操作菜品数量(int productID, int quantity)
        {
            await Startup.fsql.Update<DORVOLIO.Models.Entity.Products>()
                                .Set<bool>(a => a.UnitsOnOrder == (a.UnitsOnOrder ?? 0) + quantity).Where(a => a.ProductID == productID).ExecuteAffrowsAsync();
        }

        /// <summary>
        /// Builds one row per distinct Tax value, with a null key shown as 10%. A group at 0.21
        /// with base 10, IVA 2.10 and total 12.10 prints as "21%    10.00    2.10    12.10". N2
        /// formatting follows the current culture.
        /// </summary>
        public string 单据税率(List<DORVOLIO.Models.Restaurant.ResOrderDetails> items)
        {
            var taxLines = items.GroupBy(a => a.Tax)
                         .Select(g =>
                         {
                             //Type
                             string line = string.Format("{0:N0}%    ", (g.Key ?? 0.1) * 100);
                             //Base
                             line += string.Format("{0:N2}    ", g.Sum(a => a.BaseTotal));
                             //IVA
                             line += string.Format("{0:N2}    ", g.Sum(a => a.TaxTotal));
                             //Total
                             line += string.Format("{0:N2}", g.Sum(a => a.Total));
                             return line;
                         })
                         .ToList();
            string text = "Tipo    Base    IVA    Total" + Environment.NewLine;
            taxLines.ForEach(a =>
            {
                text += a + Environment.NewLine;
            });
            return text;
        }
        /// <summary>
        /// Same summary as the overload above, built from archived lines.
        /// </summary>
        public string 单据税率(List<DORVOLIO.Models.Restaurant.Orders_hitory_Details> items)
        {
            var taxLines = items.GroupBy(a => a.Tax)
                         .Select(g =>
                         {
                             //Type
                             string line = string.Format("{0:N0}%    ", (g.Key ?? 0.1) * 100);
                             //Base
                             line += string.Format("{0:N2}    ", g.Sum(a => a.BaseTotal));
                             //IVA
                             line += string.Format("{0:N2}    ", g.Sum(a => a.TaxTotal));
                             //Total
                             line += string.Format("{0:N2}", g.Sum(a => a.Total));
                             return line;
                         })
                         .ToList();
            string text = "Tipo    Base    IVA    Total" + Environment.NewLine;
            taxLines.ForEach(a =>
            {
                text += a + Environment.NewLine;
            });
            return text;
        }

        /// <summary>
        /// Counts the orders in either of the two unfinished statuses.
        /// </summary>
        public long OrderUnFinishCount() => Startup.fsql.Select<DORVOLIO.Models.Restaurant.ResOrders>().Where(a => a.Status == "服务中" || a.Status == "结账中").Count();
    }
}
