/*
 * Builds order reports from ResOrders for a chosen day, a chosen month or today, and adds invoice
 * titles and IVA details to each row. It also returns the e-invoice UUIDs of that report.
 * ReportTotal then sums a report's payment columns, and ReportDayDetalis loads one order's lines.
 * The JSON helpers convert between lists and DataTables. TaskList rows work as a queue: rows whose
 * Code is null are pending, read in ID order, and setting Code takes a row out of the queue. All
 * queries go through the shared Startup.fsql, and reports default to Startup.Options.
 */
using DORVOLIO.Models.Dto;
using DORVOLIO.Models.Entity;
using DORVOLIO.Models.Restaurant;
using DORVOLIO.TicketBAI;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace DORVOLIO.Restaurant
{
    public partial class Rservice
    {
        public List<ResReport> LoadReportDay(out List<string> ListEInvoiceUUID, ReportOptions _reportOptions = null)
        {
            // When no options are passed, the report uses the shared Startup.Options, so changes
            // to that object change every later default report.
            _reportOptions = _reportOptions ?? Startup.Options;

            // A set OrderDate1 filters by its day, or by its month and year when IsReportMounth is
            // set; with no date, only today's orders are kept. The status filter always applies.
            // IsOrderListOnlyApp keeps only orders whose CustomerID is longer than three
            // characters.
            var dbGetReport = Startup.fsql.Select<ResOrders>().WhereIf(_reportOptions.OrderDate1.HasValue && !_reportOptions.IsReportMounth, a => a.OrderDate.Value.Date == _reportOptions.OrderDate1.Value.Date)
                                                              .WhereIf(_reportOptions.OrderDate1.HasValue && _reportOptions.IsReportMounth, a => a.OrderDate.Value.Month == _reportOptions.OrderDate1.Value.Month && a.OrderDate.Value.Year == _reportOptions.OrderDate1.Value.Year)
                                                              .WhereIf(!_reportOptions.OrderDate1.HasValue, a => a.OrderDate.Value.Date == DateTime.Now.Date)
                                                              .WhereIf(_reportOptions.IsOrderListOnlyApp, a => a.CustomerID.Length > 3)
                                                              .Where(a => a.Status == _reportOptions.Status)
                                                              ;

            var dbGetReportItems = dbGetReport.ToList(a => new ResReport()
            {
                CustomerID = a.CustomerID,
                ShipCity = a.ShipCity,
                OrderID = a.OrderID,
                InvoiceLabel = a.InvoiceLabel,
                FacturaID = a.FacturaID,
                OrderDate = a.OrderDate,
                RequiredDate = a.RequiredDate.Value,
                Status = a.Status,
                Cash = a.Cash ?? 0,
                VISA = a.VISA ?? 0,
                PayOthers = a.PayOthers ?? 0,
                Vouchers = a.Vouchers ?? 0,
                SubTotal = a.SubTotal ?? 0,
                HisTotal = a.HisTotal ?? 0,
                EInvoiceUUID = a.EInvoiceUUID,
                EInvoiceNote = a.EInvoiceNote,
                EInvoiceNumber = a.EInvoiceNumber,
                txtInvoice = a.txtInvoice
            });
            // GetFacturaInfo changes each report row in place, so this must run before the rows
            // are returned.
            dbGetReportItems.ForEach(a => GetFacturaInfo(a));
            // UUIDs that are null, empty or "0" are left out of the list.
            ListEInvoiceUUID = dbGetReportItems.Where(a => !string.IsNullOrEmpty(a.EInvoiceUUID) && a.EInvoiceUUID != "0").Select(a => a.EInvoiceUUID).ToList();
            return dbGetReportItems;
        }

        private void GetFacturaInfo(ResReport a)
        {
            if (!string.IsNullOrWhiteSpace(a.txtInvoice) && a.txtInvoice.Contains(':'))
            {
                // Only the first two colon-separated parts are used, so "Name:12345" becomes
                // "->Name (NIF 12345)". Any further parts are left out of the title.
                a.InvoiceTitle = "->" + a.txtInvoice?.Split(':')[0] + " (NIF " + a.txtInvoice?.Split(':')[1] + ")";
                // Every colon is replaced, so each part goes on its own line.
                a.txtInvoice = a.txtInvoice?.Replace(":", Environment.NewLine);
            }

            // A blank UUID gives empty IVA details without calling 处理IvaDetalles.
            a.IvaDetalles = string.IsNullOrWhiteSpace(a.EInvoiceUUID) ? "" : 处理IvaDetalles(new List<string> { a.EInvoiceUUID });
        }

        public ResReportTotal ReportTotal(List<ResReport> report)
        {
            // An empty report gives all-zero totals.
            return new ResReportTotal()
            {
                TicketCount = report.Sum(a => a.TicketCount),
                Cash = report.Sum(a => a.Cash),
                VISA = report.Sum(a => a.VISA),
                PayOthers = report.Sum(a => a.PayOthers),
                Vouchers = report.Sum(a => a.Vouchers),
                SubTotal = report.Sum(a => a.SubTotal),
            };
        }

        public List<Orders_hitory_Details> ReportDayDetalis(int orderID, bool isReportHistory)
        {
            // History orders are read from Orders_hitory_Details, and live orders from
            // ResOrderDetails.
            if (isReportHistory)
            {
                return Startup.fsql.Select<Orders_hitory_Details>().Where(a => a.OrderID == orderID).ToList();
            }
            else
            {
                return Startup.fsql.Select<ResOrderDetails>().Where(a => a.OrderID == orderID).ToList(a => new Orders_hitory_Details { });
            }
        }

        public DataTable GenericToDataTable<T>(IList<T> list)
        {
            // Json.NET reads the column names and types from the serialized values.
            string json = JsonConvert.SerializeObject(list);
            return (DataTable)JsonConvert.DeserializeObject(json, (typeof(DataTable)));
        }

        public IList<T> DataTableToGeneric<T>(DataTable dt)
        {
            string json = JsonConvert.SerializeObject(dt);
            return JsonConvert.DeserializeObject<IList<T>>(json);
        }

        // ========== TaskList CRUD ==========

        public long DeleteAllTaskList() => Startup.fsql.Delete<TaskList>().Where(a => true).ExecuteAffrows();
        public long DeleteTaskList(int ID) => Startup.fsql.Delete<TaskList>().Where(a => a.ID == ID).ExecuteAffrows();
        public long AddTaskList(TaskList item) => Startup.fsql.Insert<TaskList>().AppendData(item).ExecuteAffrows();
        public long EditTaskList(TaskList item) => Startup.fsql.Update<TaskList>().SetSource(item).ExecuteAffrows();
        /// <summary>
        /// Only the Code column is written, while EditTaskList writes every column.
        /// </summary>
        public long UpdateTaskList(TaskList item) => Startup.fsql.Update<TaskList>().SetSource(item).UpdateColumns(a => a.Code).ExecuteAffrows();
        public long UpdateTaskList(int ID, string Code) => Startup.fsql.Update<TaskList>().Set(a => a.Code, Code).Where(a => a.ID == ID).ExecuteAffrows();
        /// <summary>
        /// This is the pending task with the lowest ID, that is, the next one in the queue.
        /// </summary>
        public TaskList GetTop1TaskList() => Startup.fsql.Select<TaskList>().Where(a => a.Code == null).OrderBy(a => a.ID).First();
        public List<TaskList> GetTaskList() => Startup.fsql.Select<TaskList>().Where(a => a.Code == null).OrderBy(a => a.ID).ToList();
        /// <summary>
        /// Dividing by 100.0 keeps the fraction, so a stored 21 gives 0.21 and the default 10 gives
        /// 0.10.
        /// </summary>
        private double GetTaxDbl { get => GetConfigInt(EnumsRes.ConfigKey.TicketTaxDouble, 10) / 100.0; }
    }
}
