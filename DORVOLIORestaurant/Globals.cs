using System;
using System.Collections.Generic;
using DORVOLIO.Models.Restaurant;

namespace DORVOLIO.Restaurant
{
    /// <summary>
    /// State the POS screens set: printer names ("name", "name:width" or "name:x:width"; a
    /// share, an IP address, COMn, LPTn or a USB path) and report switches.
    /// </summary>
    public static class G
    {
        public static string CFG_Printer = "";
        public static string CFG_PrinterCook = "";
        public static string CFG_PrinterCookII = "";
        public static string CFG_PrinterBar = "";
        public static string CFG_PrinterInvoice = "";
        /// <summary>The two network printers that ListAllPorts offers and 测试网络打印机 prints to (the second).</summary>
        public static string[] CFG_PrinterNet = { "192.168.1.231", "192.168.1.232" };
        public static bool isReportHistory;
        public static bool isReportMounth;
        public static bool isReportHistoryByDay;
        public static bool isOrderListOnlyApp;
        public static string Global_LastOrderID = "";
    }

    /// <summary>Shop settings read by the ticket printing.</summary>
    public static class S
    {
        /// <summary>The shop's TicketBAI code: the one in Rservice.appSetting.</summary>
        public static string TicketBAICode
        {
            get => Rservice.appSetting.TicketBAICode;
            set => Rservice.appSetting.TicketBAICode = value;
        }
    }

    /// <summary>Which desks DeskInit and DeskLoad list.</summary>
    public class MesasOptions
    {
        public bool IsSelectCusGroup2 { get; set; }
        /// <summary>A WHERE fragment on Customers, added as it is.</summary>
        public string WhereSQL { get; set; }
        public string Search { get; set; }
        public int? CusGroupID { get; set; }
        public bool OrderbyBusyDesk { get; set; }
        public int? PageLimit { get; set; }
    }

    public class OrdersOptions
    {
    }

    public class DeskRes
    {
        public List<ResCustomersDto> DeskList { get; set; }
        public int DeskConut { get; set; }
    }

    /// <summary>An opened or reloaded order: its menu, its lines and its total.</summary>
    public class NewOrdersPack
    {
        public int OrderID { get; set; }
        public List<ResOrdersMenu> OrdersMenu { get; set; }
        public List<ResOrdersDto> OrderDetalis { get; set; }
        public decimal Total { get; set; }
    }

    public partial class Rservice
    {
        /// <summary>What a ticket prints besides the order lines.</summary>
        public class PrintOptions
        {
            public int OrderID { get; set; }
            public int MiniFace { get; set; }
            public string ShipType { get; set; }
            public string PaymentType { get; set; }
            public string Remark { get; set; }
            public string InvoiceInfo { get; set; }
            public string Head { get; set; }
            public string Head2 { get; set; }
            public string CompanyName2 { get; set; }
            public bool PrnTicketFootNvLogo { get; set; }
            public ResCustomersLite CustomerInfo { get; set; }
        }

        /// <summary>Which orders a report takes.</summary>
        public class ReportOptions
        {
            public string Status { get; set; }
            public DateTime? OrderDate1 { get; set; }
            public string OrderDate2 { get; set; }
            public bool IsOrderListOnlyApp { get; set; }
            public bool IsReportMounth { get; set; }
            public bool IsReportHistory { get; set; }
            public bool IsReportHistoryByDay { get; set; }
        }
    }
}

namespace DORVOLIO.Lang
{
    /// <summary>
    /// Texts of the screen language, set by the host program from its language tables.
    /// </summary>
    public static class Resource
    {
        public static string Print_NumberPeople { get; set; }
    }
}
