/*
 * Creates the back end's SQL Server tables on first use, leaving tables that already exist as they
 * are. UpdateDB walks Schema in order and reads each table's name from its CREATE TABLE text. It
 * then runs that text under an IF NOT EXISTS check against sysobjects, so it can be run again
 * without error for tables already present. The computed amount columns of the two order-detail
 * tables are built by joining the LineTotal and LineBase constants into their DDL. A table that
 * already exists gets no new columns from here, even if its Schema text has changed.
 */
namespace DORVOLIO.Restaurant
{
    public partial class Rservice
    {
        // The amount of an order line: price × quantity less the line's discount (a percentage); prices include
        // the tax (Tax a fraction, 0.10 when not set), so the base is the amount divided by 1 + Tax.
        const string LineTotal = "ROUND(UnitPrice * COALESCE(Quantity, 0) * (100.0 - COALESCE(Discount, 0)) / 100.0, 2)";
        /// <summary>
        /// Worked example: UnitPrice 11.00, Quantity 2, Discount 10 and Tax 0.10 give LineTotal 11
        /// × 2 × 90 / 100 = 19.80 and LineBase 19.80 / 1.10 = 18.00, so TaxTotal = 1.80. A null
        /// Quantity counts as 0, so the line is worth 0. Both values are rounded to 2 places before
        /// TaxTotal subtracts them, so BaseTotal + TaxTotal always equals Total exactly.
        /// </summary>
        const string LineBase = "ROUND(UnitPrice * COALESCE(Quantity, 0) * (100.0 - COALESCE(Discount, 0)) / 100.0 / (1 + COALESCE(Tax, 0.10)), 2)";

        /// <summary>The tables of the back end, each created when it is absent.</summary>
        static readonly string[] Schema =
        {
            @"CREATE TABLE Categories (CategoryID int IDENTITY(1,1) PRIMARY KEY, CategoryName nvarchar(200) NOT NULL,
                CategoryName2 nvarchar(200), Description nvarchar(MAX), Reserve_function nvarchar(200), type1 nvarchar(3000),
                PrintGroup int, CONSTRAINT uk_CategoryName UNIQUE (CategoryName))",
            @"CREATE TABLE Products (ProductID int NOT NULL PRIMARY KEY, Parent nvarchar(50), UserCode nvarchar(50),
                ProductName nvarchar(200), ProductName2 nvarchar(200), CategoryID int, UnitPrice decimal(18,2),
                UnitPrice2 decimal(18,2), Step decimal(18,3), limitQty decimal(18,3), Color nvarchar(50), Option2 int,
                UnitsOnOrder int, Picture nvarchar(MAX))",
            @"CREATE TABLE CusGroupName (CusGroupID int IDENTITY(1,1) PRIMARY KEY, CusGroupname nvarchar(50), UsePrice2 bit)",
            @"CREATE TABLE Customers (CustomerID nvarchar(50) NOT NULL PRIMARY KEY, username nvarchar(50), password nvarchar(50),
                CompanyName nvarchar(200), Address nvarchar(200), City nvarchar(100), PostalCode nvarchar(20), Region nvarchar(100),
                Phone nvarchar(50), TaxNumber nvarchar(50), Color nvarchar(50), CusGroup int)",
            @"CREATE TABLE Orders (OrderID int NOT NULL PRIMARY KEY, CustomerID nvarchar(50), Status nvarchar(50),
                OrderDate datetime, OrderTime datetime, RequiredDate datetime, ShippedDate datetime, ShipType nvarchar(50),
                ShipCity nvarchar(200), ShipCustomerID nvarchar(50), Remark nvarchar(MAX), PayMode nvarchar(50),
                PaymentType nvarchar(50), InvoiceLabel nvarchar(200), txtInvoice nvarchar(MAX), EInvoiceUUID nvarchar(200),
                EInvoiceNote nvarchar(MAX), EInvoiceNumber nvarchar(200), SubTotal decimal(18,2), HisTotal decimal(18,2),
                Cash decimal(18,2), VISA decimal(18,2), PayOthers decimal(18,2), Vouchers decimal(18,2), Discount float,
                Body int, FacturaID int, AlbaranID int, TaxInclude bit NOT NULL DEFAULT 0, IsPrinted bit NOT NULL DEFAULT 0,
                PrintedTime datetime)",
            @"CREATE TABLE [Order Details] (OrderID int NOT NULL, ProductID int, UserCode nvarchar(50), ProductName nvarchar(200),
                Remark nvarchar(200), Action nvarchar(50), Quantity decimal(18,3), PrnQty decimal(18,3),
                UnitPrice decimal(18,2) NOT NULL DEFAULT 0, PriceBase decimal(18,2), Discount real, Tax real,
                BaseTotal AS (" + LineBase + "), TaxTotal AS (" + LineTotal + " - " + LineBase + "), Total AS (" + LineTotal + "))",
            @"CREATE TABLE Orders_hitory (OrderID int, CustomerID nvarchar(50), OrderDate datetime, OrderTime datetime,
                FacturaID int, RequiredDate datetime, ShippedDate datetime, Remark nvarchar(MAX), SubTotal decimal(18,2),
                PayMode nvarchar(50), Cash decimal(18,2), VISA decimal(18,2), PayOthers decimal(18,2), Body int,
                Vouchers decimal(18,2), txtInvoice nvarchar(MAX), EInvoiceUUID nvarchar(200), EInvoiceNote nvarchar(MAX),
                EInvoiceNumber nvarchar(200), InvoiceLabel nvarchar(200), ShipCustomerID nvarchar(50))",
            @"CREATE TABLE Orders_hitory_Details (OrderID int, UserCode nvarchar(50), ProductName nvarchar(200),
                Quantity decimal(18,3), UnitPrice decimal(18,2) NOT NULL DEFAULT 0, Discount real, Tax real,
                BaseTotal AS (" + LineBase + "), TaxTotal AS (" + LineTotal + " - " + LineBase + "), Total AS (" + LineTotal + "))",
            @"CREATE TABLE configWeb (ID int IDENTITY(1,1) PRIMARY KEY, keyname nvarchar(128), kevalue nvarchar(3000),
                Descr nvarchar(128), KeyType int NOT NULL DEFAULT 0, bitOnly bit, keyGroup nvarchar(128))",
            @"CREATE TABLE Config (EmployeeID int IDENTITY(1,1) PRIMARY KEY, UserID nvarchar(50), User_hide bit NOT NULL DEFAULT 0)",
            @"CREATE TABLE TaskList (ID int IDENTITY(1,1) PRIMARY KEY, Code nvarchar(MAX))",
            @"CREATE TABLE E_Invoice (ID int IDENTITY(1,1) PRIMARY KEY, OrderID int NOT NULL, CustomerName nvarchar(200),
                serie nvarchar(50), numero nvarchar(50), Error nvarchar(MAX), UUID nvarchar(200), Url nvarchar(MAX),
                HuellaInode nvarchar(MAX), responserTbaiJson nvarchar(MAX), IsTicket bit NOT NULL DEFAULT 0,
                RequestTbai nvarchar(MAX), ResponseTbai nvarchar(MAX))",
        };

        /// <summary>Creates the tables that the database lacks (first use of Startup.fsql).</summary>
        public void UpdateDB()
        {
            // Each statement runs as its own command, and there is no catch. An error in one
            // therefore stops the loop, and the tables after it in Schema are not created on that
            // run.
            foreach (var create in Schema)
            {
                // "CREATE TABLE " is 13 characters long, so the name starts at index 13 and ends
                // at the first " (". For example, "CREATE TABLE Categories (" has " (" at index
                // 23, which gives length 10 and the name "Categories". For "[Order Details]" the
                // brackets are trimmed, so the name matches how sysobjects stores it. This relies
                // on the first " (" in each text coming right after the table name.
                var table = create.Substring(13, create.IndexOf(" (") - 13).Trim('[', ']');
                // The table name is passed as the @table parameter, not joined into the SQL. xtype
                // = 'U' counts only user tables, so another kind of object with the same name does
                // not stop the CREATE. The IF applies only to the single CREATE statement appended
                // after it.
                Startup.fsql.Ado.ExecuteNonQuery("IF NOT EXISTS (SELECT name FROM sysobjects WHERE name = @table AND xtype = 'U') " + create, new { table });
            }
        }
    }
}
