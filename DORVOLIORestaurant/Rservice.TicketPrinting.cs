/*
 * Builds the text of restaurant tickets from order data and either sends it to a preview callback
 * or prints it through Printer_ESC_POS. PrintoneBig and Printone share one layout and flow for
 * kitchen and bar tickets. They pick a printer and width, build a header, add one row per order
 * detail, and then emit one ticket per area, one per product, or a single ticket, depending on
 * config flags. PrintoneHistory builds a full receipt with prices from the history tables. It
 * takes its header and footer from the private helpers at the end of this file. Each print method
 * hands the finished text to the preview delegate, and a true result from it stops the physical
 * printing in the places where the code checks it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using DORVOLIO.Models.Restaurant;
using DORVOLIO.Models.Dto;
using DORVOLIO.Services;

namespace DORVOLIO.Restaurant
{
    public partial class Rservice
    {
        #region 打印小票
        /// <summary>
        /// Prints a kitchen or bar ticket for somethins.OrderID. The kReceiptTape flag decides the
        /// output: when it is off, the text collects in previewText and goes to 打印预览; when it is
        /// on, the text goes straight to PrnTicket. The return value holds all rows with their area
        /// marks, so callers get the content even when the ticket itself was printed.
        /// </summary>
        public string PrintoneBig( EnumsRes.PrintType prntype, Rservice.PrintOptions somethins, Func<string, string, string, bool> 打印预览)
        {
            string InvoiceValue = "";
            string PrintType1 = "";
            // 选择打印机 may replace the default printer, the print-type label and the column count
            // through the ref arguments, based on prntype.
            string printerName = G.CFG_Printer;
            int columns = 48;
            选择打印机(prntype, false, ref PrintType1, ref printerName, ref columns);

            // Both rules are exactly columns characters wide; with the default 48 each is 48 '='
            // or '-' followed by a newline.
            string eqs1 = "=".PadRight(columns, '=') + Environment.NewLine;
            string dotted = "-".PadRight(columns, '-') + Environment.NewLine;

            // Default first header line is the kHead1 label followed by the order id; a non-null
            // somethins.Head replaces it entirely on the next line.
            string Head = GetConfig(EnumsRes.ConfigKey.kHead1) + somethins?.OrderID + Environment.NewLine;

            string Head1 = null;
            if (somethins.Head != null) Head = somethins.Head + Environment.NewLine;

            // Head1 starts null, so it stays null when the order has no customer company name, and
            // concatenating null below adds nothing.
            Head1 = 抬头客户资料(somethins, dotted, ref Head1, false);

            // Linea de identificación

            string dateText = DateTime.Now.ToString("HH:mm:ss");
            // Label plus wall-clock time, padded to the full width; for example a label "Hora: "
            // with "14:05:09" gives 14 characters plus 34 spaces when columns is 48.
            string dateLine = GetConfig(EnumsRes.ConfigKey.kDateLabel) + dateText;
            dateLine = dateLine.PadRight(columns, ' ') + Environment.NewLine;

            // back holds the area (Option2) of the rows collected so far. It stays null until the
            // first row with a non-null Option2 is seen in area mode.
            int? back = null;
            // txtItemTotal is the first header line and txtItemTotal2 is the '=' rule, the
            // customer block, the time line and a blank line; every ticket below starts with these
            // two.
            string txtItemTotal = Head;
            string txtItemTotal2 = eqs1;
            txtItemTotal2 = txtItemTotal2 + Head1 + dateLine + Environment.NewLine;


            // foot collects the item rows of the ticket being built and is emptied after each
            // flush; foot0 is the leading dashed rule put in front of each flushed block.
            string foot0 = ""; string foot = ""; string lastPrintGroup = "";
            char chr = ' ';
            foot0 += dotted;

            string previewText = ""; string ticketText ;


            int QtyCount = 0;
            // The third argument passes the area-mode flag to the detail query, and the loop below
            // relies on rows of the same Option2 arriving next to each other, because a ticket is
            // flushed every time the area changes.
            var loadDetails = GetTicketCookDetails(somethins.OrderID, prntype, GetConfigBool(EnumsRes.ConfigKey.kPrintRow102));
            foreach (TicketCookDetails detail in loadDetails)
            {
                // A blank line is inserted whenever PrintGroup changes between consecutive rows.
                // lastPrintGroup starts empty, so the first row never gets one, and rows with a null
                // PrintGroup compare as "".
                if (lastPrintGroup.Length > 0 && detail.PrintGroup?.ToString() != lastPrintGroup)
                {
                    // PrintGroup 第一个空行
                    foot += "   " + Environment.NewLine;
                }
                lastPrintGroup = detail.PrintGroup?.ToString() ?? "";

                // Area mode: rows with a null Option2 skip this block, keep the current back and
                // are added to the area ticket being built.
                if (GetConfigBool(EnumsRes.ConfigKey.kPrintRow102) && detail.Option2 != null)
                {
                    // Flush only on a real change from an area already seen. The first area row
                    // just records back, so nothing is flushed before any rows exist.
                    if (detail.Option2 != back && back != null)
                    {
                        // The row list for the finished area is added to the return text with the
                        // type label; area 0 gets the plain label, any other area gets a suffix
                        // such as " [A2]".
                        InvoiceValue = InvoiceValue + foot + (back == 0 ? PrintType1 : $"{PrintType1} [A{back}]") + System.Environment.NewLine;

                        // The finished area's rows are wrapped in dashed rules to form the ticket
                        // body, and that ticket carries the order remark on its own line.
                        foot = foot0 + foot + dotted;
                        string Remark2 = somethins.Remark + System.Environment.NewLine;

                        ticketText = txtItemTotal + txtItemTotal2 + foot + Remark2;
                        try
                        {
                            if (!GetConfigBool(EnumsRes.ConfigKey.kReceiptTape))
                            {
                                // Preview output for every area is gathered in previewText and
                                // shown only once, after the loop.
                                previewText += ticketText + PrintType1 + (back == 0 ? "" : $" [A{back}]") + Environment.NewLine + Environment.NewLine;
                            }
                            else
                            {
                                // Area 0 uses the type's own printer (printerName). Any other area N reads
                                // its printer name from the config key "PrinterAN".
                                string printerA = back == 0 ? printerName : GetConfig(string.Format("PrinterA{0}", back));
                                Printer_ESC_POS.PrnTicket(this, null, null, null, null,
                                txtItemTotal + txtItemTotal2 + foot + Remark2, printerA, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 1,
                                    PrintType1 + (back == 0 ? "" : (" [A" + back + "]")));
                                // kPrintCopies is the total number of tickets: a value of 3 prints
                                // the original plus 2 marked " <Copia>", while 0 or 1 prints only
                                // the original.
                                if (GetConfigInt(EnumsRes.ConfigKey.kPrintCopies, 0) > 1)
                                {
                                    for (int i = 0; i < GetConfigInt(EnumsRes.ConfigKey.kPrintCopies, 0) - 1; i++)
                                    {
                                        Printer_ESC_POS.PrnTicket(this, null, null, null, null,
                                    txtItemTotal + txtItemTotal2 + foot + Remark2, printerA, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 1,
                                    PrintType1 + (back == 0 ? "" : (" [A" + back + "]")) + " <Copia>");
                                    }
                                }
                            }
                        }
                        catch { }
                        // Clearing foot starts the next area's rows; the current detail row is
                        // added after this block, so it opens the new area's ticket.
                        foot = "";
                    }
                    back = detail.Option2;
                }
                // 厨单菜品数量
                QtyCount++;
                
                // Fixed columns for a row: the user code plus " x " padded to 6, then the quantity
                // padded to 4; for example code "12" and quantity 2 give "12 x  2   " before the
                // name. Longer codes are not cut and push the name to the right.
                foot += (detail.UserCode + " x ").PadRight(6, chr);
                // A null quantity prints as "0" here instead of throwing.
                foot += detail.Quantity.GetValueOrDefault().ToString("F0").PadRight(4, chr);
                var productName = detail.ProductName;
                // Names holding '*' carry two parts; kPrintPart1 keeps the text after the first
                // '*' and takes priority over kPrintPart0, which keeps the text before it.
                if (productName.Contains("*"))
                {
                    if (GetConfigBool(EnumsRes.ConfigKey.kPrintPart1))
                    {
                        productName = GetNamePart(productName, 1);
                    }
                    else if (GetConfigBool(EnumsRes.ConfigKey.kPrintPart0))
                    {
                        productName = GetNamePart(productName, 0);
                    }
                }
                foot += productName;
                foot += Environment.NewLine;


                // For any type other than Invoice, the print mark for this order and type is
                // cleared; this happens once per detail row with the same arguments.
                if (prntype != EnumsRes.PrintType.Invoice)
                {
                    打印后取消对应标记(somethins.OrderID, prntype);
                }

                // Single-product mode: every row becomes its own ticket with the full header and
                // remark, so an order with 5 rows gives 5 tickets.
                if (GetConfigBool(EnumsRes.ConfigKey.kPrintSingleProduct))
                {
                    foot = foot0 + foot + dotted;
                    string Remark2 = somethins.Remark + Environment.NewLine;

                    ticketText = txtItemTotal + txtItemTotal2 + foot + Remark2;
                    try
                    {
                        if (!GetConfigBool(EnumsRes.ConfigKey.kReceiptTape))
                        {
                            previewText += ticketText;
                        }
                        else
                        {
                            Printer_ESC_POS.PrnTicket(this, null, null, null, null,
                                txtItemTotal + txtItemTotal2 + foot + Remark2, printerName, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 1,
                                PrintType1);
                        }
                    }
                    catch { }
                    // In this mode the return text is the concatenation of all single-row tickets.
                    InvoiceValue += ticketText;
                    foot = "";
                }

            }
            // Neither per-product nor per-area flushing has printed the last rows yet; this block
            // builds and outputs the final ticket from what remains in foot.
            if (!GetConfigBool(EnumsRes.ConfigKey.kPrintSingleProduct))
            {
                // With back still null the suffix is just " [A]".
                InvoiceValue = InvoiceValue + foot + $" [A{back}]" + Environment.NewLine;

                foot = foot0 + foot + dotted;

                string remarkLine = somethins.Remark;
                // The Body column of the order is added to the remark as a people count only when
                // it is numeric.
                string BodyValue = SQL_quiry1($"SELECT [Body]  FROM [Orders] where [OrderID]={somethins.OrderID}");
                if (IsNumeric(BodyValue)) remarkLine += "人数：" + BodyValue;

                ticketText = txtItemTotal + txtItemTotal2 + foot + remarkLine;
                // The return text wraps all rows gathered across areas in the common header, the
                // rules, the remark and the type label, unlike ticketText, which holds only the
                // last group.
                InvoiceValue = txtItemTotal + txtItemTotal2 + foot0 + InvoiceValue + dotted + remarkLine + PrintType1 + " ";


                // An exception thrown inside the preview branch is swallowed and control falls
                // through to the physical printing below.
                try
                {
                    if (!GetConfigBool(EnumsRes.ConfigKey.kReceiptTape))
                    {
                        // In area mode the final area is added to previewText and the whole set is
                        // shown with an end marker, then the method returns without printing.
                        if (GetConfigBool(EnumsRes.ConfigKey.kPrintRow102))
                        {
                            previewText = previewText + ticketText + PrintType1 + $" [A{back}]" + Environment.NewLine + Environment.NewLine;
                            // In area mode the preview gets every area ticket gathered in previewText,
                            // followed by the final one.
                            打印预览(previewText,null,"-厨单END-");
                            return InvoiceValue;
                        }
                        else if (GetConfigBool(EnumsRes.ConfigKey.kPrintCook2) && printerName== G.CFG_PrinterCook)
                        {
                            // When the Cook-to-CookII copy is on and the chosen printer is the
                            // kitchen printer, the preview shows the ticket twice, as the printed
                            // output would.
                            打印预览(ticketText + System.Environment.NewLine + PrintType1 + "-厨单复制打印到厨单打印机II-" + System.Environment.NewLine + ticketText, null, null);

                        }
                        else
                        {
                            打印预览(ticketText + System.Environment.NewLine + PrintType1, null, null);
                        }
                        // Without receipt tape the method returns here, so the copy rules further
                        // down apply only when physically printing.
                        return $"{txtItemTotal}{txtItemTotal2}{InvoiceValue}{foot}{remarkLine}{PrintType1} [A{back}]";
                    }
                }
                catch { }

                // The last area's ticket goes to its area printer, or to printerName for area 0,
                // with the same copy count rule as inside the loop.
                if (GetConfigBool(EnumsRes.ConfigKey.kPrintRow102))
                {
                    string printerA = back == 0 ? printerName : GetConfig(string.Format("PrinterA{0}", back));
                    Printer_ESC_POS.PrnTicket(this, null, null, null, null,
                        txtItemTotal + txtItemTotal2 + foot + remarkLine, printerA, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 1,
                        PrintType1 + (back == 0 ? "" : (" [A" + back + "]")));
                    if (GetConfigInt(EnumsRes.ConfigKey.kPrintCopies, 0) > 1)
                    {
                        for (int i = 0; i < GetConfigInt(EnumsRes.ConfigKey.kPrintCopies, 0) - 1; i++)
                        {
                            Printer_ESC_POS.PrnTicket(this, null, null, null, null,
                        txtItemTotal + txtItemTotal2 + foot + remarkLine, printerA, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 1,
                        PrintType1 + (back == 0 ? "" : (" [A" + back + "]")) + " <Copia>");
                        }
                    }


                }
                else
                {
     
                        // Outside area mode the single final ticket goes to the printer chosen by
                        // 选择打印机.
                        Printer_ESC_POS.PrnTicket(this, null, null, null, null,
                        txtItemTotal + txtItemTotal2 + foot + remarkLine, printerName, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 1,
                        PrintType1);
                        if (GetConfigInt(EnumsRes.ConfigKey.kPrintCopies, 0) > 1)
                        {
                            for (int i = 0; i < GetConfigInt(EnumsRes.ConfigKey.kPrintCopies, 0) - 1; i++)
                            {
                                Printer_ESC_POS.PrnTicket(this, null, null, null, null,
                            txtItemTotal + txtItemTotal2 + foot + remarkLine, printerName, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 1,
                            PrintType1 + " <Copia>");
                            }
                        }
                    

                }

                // Extra copies to other printers follow for some ticket types. With kKitchenOnly
                // set, a copy is skipped when the target printer name equals the source printer
                // name, which avoids printing the same ticket twice on one device.
                if (GetConfigBool(EnumsRes.ConfigKey.kPrintCook2) && prntype == EnumsRes.PrintType.Cook)
                {
                    // For example, with kKitchenOnly on and CFG_PrinterCook equal to
                    // CFG_PrinterCookII, no CookII copy is printed; with kKitchenOnly off it is
                    // always printed.
                    if (!GetConfigBool(EnumsRes.ConfigKey.kKitchenOnly) ||
                    G.CFG_PrinterCook != G.CFG_PrinterCookII)
                        Printer_ESC_POS.PrnTicket(this, null, null, null, null, txtItemTotal + txtItemTotal2 + foot + remarkLine, G.CFG_PrinterCookII, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 3, "厨单复制到厨单II");
                }
                if (GetConfigBool(EnumsRes.ConfigKey.kPrintCook1) && prntype == EnumsRes.PrintType.Cook)
                {
                    if (!GetConfigBool(EnumsRes.ConfigKey.kKitchenOnly) ||
                    G.CFG_PrinterCook != G.CFG_Printer)
                        Printer_ESC_POS.PrnTicket(this, null, null, null, null, txtItemTotal + txtItemTotal2 + foot + remarkLine, G.CFG_Printer, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 2, "厨单复制到收银台");
                }
                // The remaining rules send Cook2 and Bar tickets to the cash-desk printer
                // (G.CFG_Printer) in the same way.
                if (GetConfigBool(EnumsRes.ConfigKey.kPrintCook3) && prntype == EnumsRes.PrintType.Cook2) // 厨单II复制到收银台
                {
                    if (!GetConfigBool(EnumsRes.ConfigKey.kKitchenOnly) ||
                    G.CFG_PrinterCookII != G.CFG_Printer)
                        Printer_ESC_POS.PrnTicket(this, null, null, null, null, txtItemTotal + txtItemTotal2 + foot + remarkLine, G.CFG_Printer, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 2, "厨单II复制到收银台");
                }
                if (GetConfigBool(EnumsRes.ConfigKey.kPrintBar1) && prntype == EnumsRes.PrintType.Bar) // 酒吧单复制到收银台
                {
                    if (!GetConfigBool(EnumsRes.ConfigKey.kKitchenOnly) ||
                     G.CFG_PrinterBar != G.CFG_Printer)
                        Printer_ESC_POS.PrnTicket(this, null, null, null, null, txtItemTotal + txtItemTotal2 + foot + remarkLine, G.CFG_Printer, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 2, "酒吧单复制到收银台");
                }

            }
            else
            {
                // Single-product mode without receipt tape shows all gathered tickets at once; if
                // the callback returns false, InvoiceValue is returned instead.
                if (打印预览(previewText, null, null)) { return previewText; }
            }

            return InvoiceValue;
        }

        /// <summary>
        /// Returns the part at index firstPart of a '*'-separated name, or the name unchanged when
        /// it has no '*'; for example "Pollo*Chicken" with 1 gives "Chicken" and with 0 gives
        /// "Pollo".
        /// </summary>
        public  string GetNamePart(string TProductName,int firstPart)
        {
            var pcs = TProductName.Split('*');

            // Only indexes 0 and 1 are used by the callers, so any split with two or more pieces
            // has the requested index.
            if (pcs.Length > 1)
            {
                TProductName = pcs[firstPart];
            }

            return TProductName;
        }
        /// <summary>
        /// Same ticket flow as PrintoneBig, with a few changes: area flushing also runs under the
        /// kPrintProductGroup guard; area tickets always print on the config printer "PrinterA"
        /// plus the area number, area 0 included; and the preview shows InvoiceValue. The orderID
        /// and forceEInvoice parameters are not read; the order comes from somethins.OrderID. The
        /// method contains no await, so it completes synchronously.
        /// </summary>
        public async Task<string> Printone(int orderID,EnumsRes.PrintType prntype, PrintOptions somethins,bool forceEInvoice, Func<string, string, string, bool> 打印预览 )
        {
            string InvoiceValue = "";//小票打印全部内容
            string PrintType1 = "";
            string previewText = "";
            string printerName = G.CFG_Printer;
            int columns = 48;
            选择打印机(prntype, false, ref PrintType1, ref printerName, ref columns);

            string eqs1 = "=".PadRight(columns, '=') + Environment.NewLine;
            string dotted = "-".PadRight(columns, '-') + Environment.NewLine;

            string Head = GetConfig(EnumsRes.ConfigKey.kHead1) + somethins.OrderID + Environment.NewLine;

            string Head1 = null;
            if (somethins.Head != null) Head = somethins.Head + Environment.NewLine;

            Head1 = 抬头客户资料(somethins, dotted, ref Head1, false);
            
            // Linea de identificación

            string dateText = DateTime.Now.ToString("HH:mm:ss");
            string dateLine = GetConfig(EnumsRes.ConfigKey.kDateLabel) + dateText;
            dateLine = dateLine.PadRight(columns, ' ') + Environment.NewLine;

            int? back = null;
            string txtItemTotal = Head;
            string txtItemTotal2 = eqs1;
            txtItemTotal2 = txtItemTotal2 + Head1 + dateLine + Environment.NewLine;


            string foot0 = ""; string foot = ""; string lastPrintGroup = "";
            char chr = ' ';
            foot0 += dotted;

            string ticketText ;


            int QtyCount = 0;
            var loadDetails = GetTicketCookDetails(somethins.OrderID, prntype, GetConfigBool(EnumsRes.ConfigKey.kPrintRow102));
            foreach (TicketCookDetails detail in loadDetails)
            {
                if (lastPrintGroup.Length > 0 && detail.PrintGroup?.ToString() != lastPrintGroup)
                {
                    // PrintGroup 第一个空行
                    foot += "   " + Environment.NewLine;
                }
                lastPrintGroup = detail.PrintGroup?.ToString() ?? "";

                // Area flushing needs both this guard and kPrintRow102 with a non-null Option2;
                // kPrintProductGroup alone only changes printer selection further down.
                if (GetConfigBool(EnumsRes.ConfigKey.kPrintProductGroup) || GetConfigBool(EnumsRes.ConfigKey.kPrintRow102))
                {
                    if(GetConfigBool(EnumsRes.ConfigKey.kPrintRow102) && detail.Option2 != null)
                    {
                        if (detail.Option2 != back && back != null)
                        {
                            InvoiceValue = InvoiceValue + foot + (back == null ? PrintType1 : $"{PrintType1} [A{back}]") + System.Environment.NewLine;

                            foot = foot0 + foot + dotted;
                            string Remark2 = somethins.Remark + System.Environment.NewLine;

                            ticketText = txtItemTotal + txtItemTotal2 + foot + Remark2;
                            try
                            {
                                if (!GetConfigBool(EnumsRes.ConfigKey.kReceiptTape))
                                {
                                    previewText += ticketText;
                                }
                                else
                                {
                                    // Area printers are looked up by building the config key from
                                    // back, for example "PrinterA3" for area 3.
                                    Printer_ESC_POS.PrnTicket(this, null, null, null, null,
                                    txtItemTotal + txtItemTotal2 + foot + Remark2, GetConfig(string.Format("PrinterA{0}", back)), "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 1,
                                        PrintType1 + (back == null ? "" : (" [A" + back + "]")));
                                    if (GetConfigInt(EnumsRes.ConfigKey.kPrintCopies, 0) > 1)
                                    {
                                        for (int i = 0; i < GetConfigInt(EnumsRes.ConfigKey.kPrintCopies, 0) - 1; i++)
                                        {
                                            Printer_ESC_POS.PrnTicket(this, null, null, null, null,
                                        txtItemTotal + txtItemTotal2 + foot + Remark2, GetConfig(string.Format("PrinterA{0}", back)), "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 1,
                                        PrintType1 + (back == null ? "" : (" [A" + back + "]")) + " <Copia>");
                                        }
                                    }
                                }
                            }
                            catch { }
                            foot = "";
                        }
                        back = detail.Option2;
                    }
                }


                QtyCount++;
                foot += (detail.UserCode + " x ").PadRight(6, chr);
                // Quantity must be non-null here; Value throws InvalidOperationException on a null
                // quantity, where PrintoneBig prints 0.
                foot += detail.Quantity.Value.ToString("F0").PadRight(4, chr);
                var productName = detail.ProductName;
                if (productName.Contains("*"))
                {
                    if (GetConfigBool(EnumsRes.ConfigKey.kPrintPart1))
                    {
                        productName = GetNamePart(productName, 1);
                    }
                    else if (GetConfigBool(EnumsRes.ConfigKey.kPrintPart0))
                    {
                        productName = GetNamePart(productName, 0);
                    }
                }
                foot += productName;
                foot += Environment.NewLine;


                if (prntype != EnumsRes.PrintType.Invoice)
                {
                    打印后取消对应标记(somethins.OrderID, prntype);
                }

                if (GetConfigBool(EnumsRes.ConfigKey.kPrintSingleProduct))
                {
                    foot = foot0 + foot + dotted;
                    string Remark2 = somethins.Remark + System.Environment.NewLine;

                    ticketText = txtItemTotal + txtItemTotal2 + foot + Remark2;
                    try
                    {
                        if (!GetConfigBool(EnumsRes.ConfigKey.kReceiptTape))
                        {
                            previewText += ticketText;
                        }
                        else
                        {
                            // In single-product mode, with either grouping flag on, each row goes
                            // to the printer of the current area instead of printerName.
                            Printer_ESC_POS.PrnTicket(this, null, null, null, null,
                                txtItemTotal + txtItemTotal2 + foot + Remark2, GetConfigBool(EnumsRes.ConfigKey.kPrintProductGroup) || GetConfigBool(EnumsRes.ConfigKey.kPrintRow102) ? GetConfig(string.Format("PrinterA{0}", back)) : printerName, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 1,
                                PrintType1 + (back == null ? "" : (" [A" + back + "]")));
                        }
                    }
                    catch { }
                    InvoiceValue += ticketText;
                    foot = "";
                }

            }
            if (!GetConfigBool(EnumsRes.ConfigKey.kPrintSingleProduct))
            {
                // At this point InvoiceValue holds only the rows flushed per area plus the
                // remaining rows; the header and remark are wrapped around it where InvoiceValue
                // is assigned again below.
                InvoiceValue = InvoiceValue + foot + $" [A{back}]" + Environment.NewLine;

                foot = foot0 + foot + dotted;

                string remarkLine = somethins.Remark;
                string BodyValue = SQL_quiry1($"SELECT [Body]  FROM [Orders] where [OrderID]={somethins.OrderID}");
                // Same people-count suffix as PrintoneBig, with the label taken from the language
                // resources.
                if (IsNumeric(BodyValue)) remarkLine += $"{Lang.Resource.Print_NumberPeople}：" + BodyValue;

                ticketText = txtItemTotal + txtItemTotal2 + foot + remarkLine;
                // From here InvoiceValue is the full text of all rows with header and remark, and
                // this is the text the preview shows below.
                InvoiceValue = txtItemTotal + txtItemTotal2 + foot0 + InvoiceValue + dotted + remarkLine + PrintType1 + " ";
                // The if has the whole try statement as its body, so with receipt tape on the code
                // skips the preview and goes straight to printing.
                if (!GetConfigBool(EnumsRes.ConfigKey.kReceiptTape))
                try
                {
                    if (GetConfigBool(EnumsRes.ConfigKey.kPrintRow102))
                    {
                        // In area mode the preview shows the full text followed by the last area's
                        // ticket, and the method returns without printing.
                        InvoiceValue = InvoiceValue + ticketText + PrintType1 + $" [A{back}]" + Environment.NewLine + Environment.NewLine;
                        打印预览(InvoiceValue, null, null);
                        return InvoiceValue;
                    }
                    else if (GetConfigBool(EnumsRes.ConfigKey.kPrintCook2) && printerName==G.CFG_PrinterCook)
                    {
                        // The copy text is passed as the second callback argument; the callback
                        // decides how it is used.
                        打印预览(InvoiceValue + System.Environment.NewLine + PrintType1 +  "-厨单复制打印到厨单打印机II-" + System.Environment.NewLine + InvoiceValue, ticketText, null);

                    }
                    else
                    {
                        // previewText carries any area or single-product tickets gathered in the
                        // loop, passed separately from the main text.
                        打印预览(InvoiceValue + System.Environment.NewLine + PrintType1, previewText, null);
                    }
                    return $"{txtItemTotal}{txtItemTotal2}{InvoiceValue}{foot}{remarkLine}{PrintType1} [A{back}]";
                }
                catch { }

                // With either grouping flag on, the final ticket prints on the area printer taken
                // from config using the last back value.
                if (GetConfigBool(EnumsRes.ConfigKey.kPrintProductGroup) || GetConfigBool(EnumsRes.ConfigKey.kPrintRow102))
                {
                    string printerA = GetConfigBool(EnumsRes.ConfigKey.kPrintRow102) ? GetConfig(string.Format("PrinterA{0}", back)) : GetConfig($"PrinterA{back}");
                    Printer_ESC_POS.PrnTicket(this, null, null, null, null,
                        txtItemTotal + txtItemTotal2 + foot + remarkLine, printerA, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 1,
                        PrintType1 + (back == null ? "" : (" [A" + back + "]")));
                    if (GetConfigInt(EnumsRes.ConfigKey.kPrintCopies, 0) > 1)
                    {
                        for (int i = 0; i < GetConfigInt(EnumsRes.ConfigKey.kPrintCopies, 0) - 1; i++)
                        {
                            Printer_ESC_POS.PrnTicket(this, null, null, null, null,
                        txtItemTotal + txtItemTotal2 + foot + remarkLine, printerA, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 1,
                        PrintType1 + (back == null ? "" : (" [A" + back + "]")) + " <Copia>");
                        }
                    }


                }
                else
                {
    
                        Printer_ESC_POS.PrnTicket(this, null, null, null, null,
                        txtItemTotal + txtItemTotal2 + foot + remarkLine, printerName, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 1,
                        PrintType1);
                        if (GetConfigInt(EnumsRes.ConfigKey.kPrintCopies, 0) > 1)
                        {
                            for (int i = 0; i < GetConfigInt(EnumsRes.ConfigKey.kPrintCopies, 0) - 1; i++)
                            {
                                Printer_ESC_POS.PrnTicket(this, null, null, null, null,
                            txtItemTotal + txtItemTotal2 + foot + remarkLine, printerName, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 1,
                            PrintType1 + " <Copia>");
                            }
                        }
                    

                }

                if (GetConfigBool(EnumsRes.ConfigKey.kPrintCook2) && prntype == EnumsRes.PrintType.Cook)
                {
                    if (!GetConfigBool(EnumsRes.ConfigKey.kKitchenOnly) ||
                    G.CFG_PrinterCook != G.CFG_PrinterCookII)
                        Printer_ESC_POS.PrnTicket(this, null, null, null, null, txtItemTotal + txtItemTotal2 + foot + remarkLine, G.CFG_PrinterCookII, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 3, "厨单复制到厨单II");
                }
                if (GetConfigBool(EnumsRes.ConfigKey.kPrintCook1) && prntype == EnumsRes.PrintType.Cook)
                {
                    if (!GetConfigBool(EnumsRes.ConfigKey.kKitchenOnly) ||
                    G.CFG_PrinterCook != G.CFG_Printer)
                        Printer_ESC_POS.PrnTicket(this, null, null, null, null, txtItemTotal + txtItemTotal2 + foot + remarkLine, G.CFG_Printer, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 2, "厨单复制到收银台");
                }
                if (GetConfigBool(EnumsRes.ConfigKey.kPrintCook3) && prntype == EnumsRes.PrintType.Cook2) // 厨单II复制到收银台
                {
                    if (!GetConfigBool(EnumsRes.ConfigKey.kKitchenOnly) ||
                    G.CFG_PrinterCookII != G.CFG_Printer)
                        Printer_ESC_POS.PrnTicket(this, null, null, null, null, txtItemTotal + txtItemTotal2 + foot + remarkLine, G.CFG_Printer, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 2, "厨单II复制到收银台");
                }
                if (GetConfigBool(EnumsRes.ConfigKey.kPrintBar1) && prntype == EnumsRes.PrintType.Bar) // 酒吧单复制到收银台
                {
                    if (!GetConfigBool(EnumsRes.ConfigKey.kKitchenOnly) ||
                     G.CFG_PrinterBar != G.CFG_Printer)
                        Printer_ESC_POS.PrnTicket(this, null, null, null, null, txtItemTotal + txtItemTotal2 + foot + remarkLine, G.CFG_Printer, "9100", false, false, GetConfigBool(EnumsRes.ConfigKey.kCut), 2, "酒吧单复制到收银台");
                }

            }
            else
            {
                // Single-product mode without receipt tape previews InvoiceValue, which here holds
                // the concatenated single-row tickets.
                if (打印预览(InvoiceValue, null, null)){ return InvoiceValue; }
            }

            return InvoiceValue;
        }

        /// <summary>
        /// Rebuilds a receipt with quantities, prices, subtotal, tax or QR footer for an order
        /// stored in the history tables, then previews it or prints it. A true result from 打印预览
        /// means the preview has handled it, and nothing is sent to the printer. orderID and
        /// forceEInvoice are not read; somethins.OrderID selects the order.
        /// </summary>
        public string PrintoneHistory(int orderID, EnumsRes.PrintType prntype, PrintOptions somethins, bool forceEInvoice,Func<string, string, string, bool> 打印预览)
        {
            var Orders_ = GetTicketHitory(somethins.OrderID);
            // facturaID is empty when the order has no invoice number, and that emptiness decides
            // between the invoice and ticket headers below.
            string facturaID = Orders_.FacturaID == null ? "" : Orders_.FacturaID.ToString();
            string labelledFacturaID = "";
            string tickBaiOrderPrintMsg = "", qrText = "", qrRest = "";
            // With kMergeNoTax, labelledFacturaID is non-empty only when the history row carries both a
            // positive FacturaID and an invoice label. That selects the simplified-invoice label
            // further down.
            if (GetConfigBool(EnumsRes.ConfigKey.kMergeNoTax))
            {
                string sql = string.Format("SELECT FacturaID  FROM Orders_hitory where OrderID={0} and FacturaID>0 and DATALENGTH(InvoiceLabel)>0",  somethins.OrderID);
                labelledFacturaID = SQL_quiry1(sql);
            }
            // The ticket code is processed only when S.TicketBAICode is set. A non-empty
            // qrText produced here later replaces the normal footer with a QR code.
            if (!string.IsNullOrEmpty(S.TicketBAICode))
            {
                处理票号(ref tickBaiOrderPrintMsg, somethins.OrderID, ref qrText, ref qrRest, null);
            }

            string InvoiceValue = "";
            string PrintType1 = "";
            string printerName = G.CFG_Printer;
            int columns = 48;
            // The second argument is true only when the order has an invoice number and an invoice
            // printer is configured, letting 选择打印机 choose that printer.
            选择打印机(prntype, facturaID.Length > 0 && G.CFG_PrinterInvoice.Length>0, ref PrintType1, ref printerName, ref columns);

            string eqs1 = "=".PadRight(columns, '=') + Environment.NewLine;
            string dotted = "-".PadRight(columns, '-') + Environment.NewLine;

            string Head0 = "";

            string Head3 = null, Head4 = null;
            // With PrnTicketFootNvLogo set, the stored logo command is placed at the start of the
            // header before the shop name.
            if (somethins.PrnTicketFootNvLogo) Head0 = Printer_ESC_POS.PrnNVlogo(Head0) + System.Environment.NewLine;
            // Head0 gets the shop name lines and Head3 the shop's company data; Guid and
            // CompanyName are null here, so only the shop-name and Head2 branches of 小票抬头 can
            // apply.
            小票抬头(somethins, ref Head0, ref Head3, null, null);

            // The customer block is appended after the shop data; true makes it read
            // ShipCustomerID from Orders_hitory instead of Orders.
            Head3 = 抬头客户资料(somethins, dotted, ref Head3, true);


            try
            {
                // txtInvoice is a ':'-separated customer record with at least six fields, laid out
                // as name, CIF, street, city, phone and postal code. For example "A:B:C:D:E:F"
                // prints "F" before "D" on the address line.
                string txtInvoice = Orders_.txtInvoice;
                if (!string.IsNullOrWhiteSpace(txtInvoice) && txtInvoice.Contains(":"))
                {
                    var pcs = txtInvoice.Split(':');
                    // Fewer than six fields throw IndexOutOfRangeException, which the empty catch
                    // swallows, so InvoiceInfo keeps its earlier value.
                    somethins.InvoiceInfo = $"Cliente: \r\n  {pcs[0]}\r\n  CIF: {pcs[1]}\r\n  {pcs[2]}   {pcs[5]}{pcs[3]}\r\n  Tlf: {pcs[4]}\r\n";
                }
            }
            catch { }

            // 抬头客户资料 can return null when there is neither shop data nor customer data, so this
            // keeps the padding below from failing.
            if (Head3 == null) Head3 = "";
            Head3 = Head3.PadRight(columns, ' ') + Environment.NewLine + Environment.NewLine;

            // Linea de identificación

            string dateText = Orders_.OrderDate.Value.ToString("dd/MM/yyyy");
            // The history receipt shows the order's date as dd/MM/yyyy, not the current time.
            string dateLine = GetConfig(EnumsRes.ConfigKey.kDateLabel) +  dateText;
            dateLine = dateLine.PadRight(columns, ' ') + Environment.NewLine;


            // The header number line is chosen in priority order: a caller-given Head, then
            // nothing when a QR code is used (the date line is also dropped), then the
            // simplified-invoice label, then the invoice label, and last the ticket label with the
            // order id.
            if (somethins.Head != null)
            {
                Head4 = somethins.Head;

            }
            else if (qrText != null && qrText.Length > 0)
            {
                dateLine = "";
                Head4 = "";
            }
            else if (labelledFacturaID.Length > 0 || (somethins.InvoiceInfo != null && string.IsNullOrWhiteSpace(somethins.InvoiceInfo)))
            {
                // This label applies when a labelled invoice was found, or when InvoiceInfo is set
                // but blank.
                Head4 = GetConfig(EnumsRes.ConfigKey.kFacturaSimpLabel) + facturaID;
            }
            else if (facturaID.Length > 0)
            {
                Head4 = GetConfig(EnumsRes.ConfigKey.kFacturaLabel) + facturaID;
            }else
            {
                Head4 = GetConfig(EnumsRes.ConfigKey.kHead1) + somethins.OrderID.ToString();
            }

            // Head4 is never null at this point; the ?. only guards the padding call.
            Head4 = Head4?.PadRight(columns, ' ') + Environment.NewLine;


            string headH = Head0;
            // When kShowKitchenOrder is off, the logo, shop name and shop and customer data are
            // all left out, and only the rules, date and number lines remain.
            if (!GetConfigBool(EnumsRes.ConfigKey.kShowKitchenOrder))
            {
                headH = "";
                Head3 = "";
            }
            // The invoice customer block, when present, is framed by dashed rules under the
            // header.
            string headT = eqs1 + Head3 + dateLine + Head4;
            if (!string.IsNullOrWhiteSpace(somethins.InvoiceInfo))
            {
                headT = headT + dotted + somethins.InvoiceInfo + dotted + Environment.NewLine;
            }


            //Details
            string push = "";
            char chr = ' ';
            // With 48 columns the name column is 32 wide, leaving 4 for quantity and 6 each for
            // unit price and total.
            int nameWidth = columns - 4 - 6 - 6;
            // Column titles take 4, nameWidth, 5 and 6 characters, one less than the data rows,
            // which use 6 for the price.
            push += GetConfig(EnumsRes.ConfigKey.kColQuantity).PadRight(4, chr);
            push += GetConfig(EnumsRes.ConfigKey.kColProduct).PadRight(nameWidth, chr);
            push += GetConfig(EnumsRes.ConfigKey.kColPrice).PadRight(5, chr);
            push += GetConfig(EnumsRes.ConfigKey.kColTotal).PadLeft(6, chr);
            push += Environment.NewLine;

            push += dotted;

            var detailsCount = 0;
            List<Orders_hitory_Details> LoadDetails = GetTicketDetailsHitory(somethins.OrderID);
            
            foreach (Orders_hitory_Details detail in LoadDetails)
            {
                detailsCount++;
                push += detail.Quantity.ToString("F0").PadRight(4, chr);
                // Here kPrintPart1Sum keeps the part before the first '*' and kPrintPart0Sum the
                // part after it. The name is changed on the detail object itself.
                if (detail.ProductName.Contains("*"))
                {
                    if (GetConfigBool(EnumsRes.ConfigKey.kPrintPart1Sum))
                    {
                        detail.ProductName = GetNamePart(detail.ProductName, 0);
                    }
                    else if (GetConfigBool(EnumsRes.ConfigKey.kPrintPart0Sum))
                    {
                        detail.ProductName = GetNamePart(detail.ProductName, 1);
                    }
                }
                // Width is measured in bytes of the system default code page, so a double-byte
                // character counts as two columns, matching a printer that prints such characters
                // double width.
                int byteCount = Encoding.Default.GetByteCount(detail.ProductName);
                // For example, with nameWidth 32 a 40-byte name is cut to its first 32 bytes, and
                // a 20-byte name gets 12 spaces to reach 32.
                if (byteCount > nameWidth)
                {
                    // Truncating to nameWidth bytes can split a double-byte character. Any '?' in the
                    // decoded result is blanked, which also replaces any '?' that was in the name.
                    char[] chars = Encoding.Default.GetChars(Encoding.Default.GetBytes(detail.ProductName), 0, nameWidth);
                    detail.ProductName = (new string(chars)).Replace("?", " ");
                }
                else
                {
                    string padding = " ";
                    try
                    {
                        // The pad starts from one space and only widens when nameWidth minus the byte
                        // count is above 1, so a name one byte short of nameWidth still gets one space.
                        padding = padding.PadRight(nameWidth - byteCount, chr);
                    }
                    catch
                    {
                        try
                        {
                            padding = padding.PadRight(nameWidth - byteCount);
                        }
                        catch { }
                    }
                    detail.ProductName = detail.ProductName + padding;
                }
                push += detail.ProductName;

                // Price and total use the "N2" format of the current culture and are padded to 6
                // on the left; longer values are not cut and widen the row.
                push += detail.UnitPrice.ToString("N2").PadLeft(6, chr);
                push += detail.Total.ToString("N2").PadLeft(6, chr);
                push += Environment.NewLine;
            }

            push += dotted;

            string foot2;
            // Default footer is the print-type label and the remark; it is replaced below when a
            // QR code or tax summary applies.
            if (string.IsNullOrWhiteSpace(PrintType1)) foot2 = ""; else foot2 = "Impresion：" + PrintType1 + Environment.NewLine + somethins.Remark;

            
            try
            {
                // A non-empty qrText makes the footer the ticket code message, qrRest and the QR
                // code command; otherwise the tax summary is used when tax rates are shown or the
                // order is invoiced.
                if (!string.IsNullOrEmpty(qrText))
                {
                    tickBaiOrderPrintMsg = tickBaiOrderPrintMsg + qrRest + "\r\n";
                    // The QR code carries qrText, and the text above it holds the invoice lines and
                    // qrRest. This replaces the print-type footer.
                    tickBaiOrderPrintMsg = tickBaiOrderPrintMsg + Printer_ESC_POS.QrCode(qrText, (5 + 2), (int)Printer_ESC_POS.MODEL_ENUM.ECSINGLE.GS_DISABLE, (int)Printer_ESC_POS.QR_ERROR.QR_MODE__M) + "\r\n\r\n";
                    foot2 = tickBaiOrderPrintMsg;
                }
                else if (GetConfigBool(EnumsRes.ConfigKey.kShowTaxRate) || facturaID.Length > 0)
                {
                    // The tax summary is built from the same detail list, after the name changes
                    // made in the loop above.
                    foot2 = 单据税率(LoadDetails);
                }

            }
            catch { }
            // Remark and up to three configured footer lines are appended after whichever footer
            // was chosen.
            foot2 = 票脚(somethins, foot2);

            // A null subtotal prints as 0.00.
            decimal subTotal = Orders_.SubTotal.GetValueOrDefault();
            string foot = $"{GetConfig(EnumsRes.ConfigKey.kSubTotalLabel)}{subTotal:N2}{Environment.NewLine}";
            if (GetConfigBool(EnumsRes.ConfigKey.kPrintCallNoInitialing))
            {
                string tickOrderId=somethins!=null? somethins.OrderID.ToString():null;
                try
                {
                    // The call number is the last three digits of the order id; for example order
                    // 12345 prints "345" and order 42 prints "42".
                    foot += Environment.NewLine + GetConfig(EnumsRes.ConfigKey.kCallNoInitialing) + " : " + ( tickOrderId.Length>3? tickOrderId.Substring(tickOrderId.Length - 3, 3) : tickOrderId) + Environment.NewLine;   
                }
                catch
                {
                    // If building the short number throws, the full order id text is used instead.
                    foot += Environment.NewLine + GetConfig(EnumsRes.ConfigKey.kCallNoInitialing) + " : " + tickOrderId + Environment.NewLine;
                }              

            }

            // The preview gets the same parts PrnTicket receives, joined with one blank line
            // between the totals and the footer.
            InvoiceValue = headH + headT + push + foot + Environment.NewLine + foot2;
            if (打印预览(InvoiceValue, PrintType1, null)) { return InvoiceValue; }


            // The parts are passed separately, so PrnTicket can format header, body and footer on
            // its own; the cut flag is passed as false here instead of the kCut setting.
            Printer_ESC_POS.PrnTicket(this, headH, headT, push, foot, foot2, printerName, "9100", true, true, false, 0, null);

            return InvoiceValue;
        }

        /// <summary>
        /// Adds the customer block to head2 only when the order has a customer company name;
        /// otherwise head2 comes back unchanged and may still be null. It reads ShipCustomerID from
        /// Orders_hitory when the last argument is true, otherwise from Orders. It also sets
        /// options.ShipType when that is empty, so callers see the change in the shared options
        /// object.
        /// </summary>
        private string 抬头客户资料(PrintOptions options, string separator, ref string head2, bool Orders_hitory = false)
        {
            if (options.CustomerInfo?.CompanyName != null && options.CustomerInfo.CompanyName.Length > 0)
            {
                // The query turns a null ShipCustomerID into '0', so the string compare below can
                // tell "no ship customer" apart from a real id.
                string shipCustomerID = string.Format("SELECT case when ShipCustomerID is null then '0' else ShipCustomerID end  FROM {0} where OrderID={1}", Orders_hitory ? "Orders_hitory" : "Orders", options.OrderID);
                shipCustomerID = SQL_quiry1(shipCustomerID);

                // Takeaway can be detected by phone length: with kTakeawayVer2 on and a length
                // setting of 9, a 9-digit phone counts as takeaway.
                bool takeawayByPhone = GetConfigBool(EnumsRes.ConfigKey.kTakeawayVer2) &&
                             options.CustomerInfo?.Phone?.Length == GetConfigInt(EnumsRes.ConfigKey.kTakeawayVer2Length, 0);
                // Remark must be non-null here, as Contains is called on it; the three marker
                // texts are matched exactly, case and spacing included.
                bool takeawayByRemark = (options.Remark.Contains("Forma: 外 卖") || options.Remark.Contains("Forma: TakeAway") ||
                               options.Remark.Contains("Forma: Para llevar"));
                // The takeaway label needs both a ship customer and one of the two takeaway signs;
                // otherwise the plain customer label is used.
                if (shipCustomerID != "0" && (takeawayByPhone || takeawayByRemark))
                {
                    head2 += Environment.NewLine + separator + GetConfig(EnumsRes.ConfigKey.kTakeawayCustomer) + options.CustomerInfo.CompanyName + Environment.NewLine;
                    if (string.IsNullOrWhiteSpace(options.ShipType)) options.ShipType = "takeaway";
                }
                else
                {
                    head2 += Environment.NewLine + GetConfig(EnumsRes.ConfigKey.kCustomer) + options.CustomerInfo.CompanyName + Environment.NewLine;
                    if (string.IsNullOrWhiteSpace(options.ShipType)) options.ShipType = "inside";
                }
                // Address, city, postal code and phone are each added only when non-blank. City
                // and postal code are joined with commas, and a line break follows the postal
                // code.
                head2 = 读取抬头信息(options.CustomerInfo.Address, head2);
                head2 = 读取抬头信息(options.CustomerInfo.City, head2, attText: ",");
                head2 = 读取抬头信息(options.CustomerInfo.PostalCode, head2, true, ",");
                head2 = 读取抬头信息(options.CustomerInfo.Phone, head2, attText: GetConfig(EnumsRes.ConfigKey.kPhone));
            }

            return head2;
        }

        /// <summary>
        /// Strips printer control sequences so the text can be shown as plain characters. The
        /// multi-character sequences are removed before the single ESC, GS and DLE characters. This
        /// order matters: once those bytes are gone, the longer sequences would no longer match and
        /// their leftover characters would remain in the text.
        /// </summary>
        public string ReplaceSimplo(string commands)
        {
            string ESC = Chr(27);
            String INIT = ESC + "@";
            String GS = Chr(29);
            ASCIIEncoding toAscii = new ASCIIEncoding();
            String CASH_DRAWER_PULSE = toAscii.GetString(new byte[] { 28, 112, 1, 0 });
            String LEFT_ALIGNMENT = GS + "!" + Chr(3);
            String FONT_SIZE = Printer_ESC_POS.SetFontSize("", 0);
            String BARCODE_START = GS + "H2" + GS + "k" + Chr(Printer_ESC_POS.BARCODE_CODE128) + Chr(123) + Chr(66);
            String NULL_CHARACTER = Chr(0); // empty character required for correct thermer printing
            String DLE = Chr(16);
            String invert = Chr(1);
            String AC = "!";

            // Each Replace removes every occurrence, including those inside ordinary text.
            commands = commands.Replace(INIT, "")
                .Replace(CASH_DRAWER_PULSE, "")
                .Replace(LEFT_ALIGNMENT, "")
                .Replace(FONT_SIZE, "")
                .Replace(BARCODE_START, "")
                .Replace(NULL_CHARACTER, "")
                .Replace(ESC, "")
                .Replace(DLE, "")
                .Replace(GS, "")
                .Replace(invert, "")
                .Replace(AC, "");
            return commands;
        }
        /// <summary>
        /// Adds the remark directly to the footer with no separator, then puts each non-blank
        /// kFoot1 to kFoot3 line on a new line in that order.
        /// </summary>
        private string 票脚(PrintOptions options, string foot)
        {
            foot += options.Remark;
            if (!string.IsNullOrWhiteSpace(GetConfig(EnumsRes.ConfigKey.kFoot1))) foot = foot + Environment.NewLine + GetConfig(EnumsRes.ConfigKey.kFoot1);
            if (!string.IsNullOrWhiteSpace(GetConfig(EnumsRes.ConfigKey.kFoot2))) foot = foot + Environment.NewLine + GetConfig(EnumsRes.ConfigKey.kFoot2);
            if (!string.IsNullOrWhiteSpace(GetConfig(EnumsRes.ConfigKey.kFoot3))) foot = foot + Environment.NewLine + GetConfig(EnumsRes.ConfigKey.kFoot3);
            return foot;
        }
        /// <summary>
        /// Fills head with the shop name and head2 with shop details when a shop name is
        /// configured; otherwise head2 is set from options.Head2, or a WeChat line built from Guid
        /// or CompanyName. If none applies, both stay unchanged.
        /// </summary>
        private void 小票抬头(PrintOptions options,ref string head, ref string head2,string Guid, string CompanyName)
        {
            if (!string.IsNullOrWhiteSpace(GetConfig(EnumsRes.ConfigKey.kShopName)))
            {
                head = head + GetConfig(EnumsRes.ConfigKey.kShopName) + Environment.NewLine;
                // CompanyName2 follows the shop name on its own line, and only when it is
                // non-blank.
                head = 读取抬头信息(options.CompanyName2, head, true);
                head2 = 读取抬头信息(GetConfig(EnumsRes.ConfigKey.kShopCompany), head2);
                head2 = 读取抬头信息(GetConfig(EnumsRes.ConfigKey.kShopCif), head2, true);
                head2 = 读取抬头信息(GetConfig(EnumsRes.ConfigKey.kShopAddress), head2);
                head2 = 读取抬头信息(GetConfig(EnumsRes.ConfigKey.kShopCity), head2, attText: ",");
                head2 = 读取抬头信息(GetConfig(EnumsRes.ConfigKey.kShopPostalCode), head2, attText: ",");
                // Each shop field is added only when configured; the phone starts a new line with
                // "Tel: " and the WeChat id follows on the same line.
                head2 = 读取抬头信息(GetConfig(EnumsRes.ConfigKey.kShopPhone), head2, attText: Environment.NewLine + "Tel: ");
                head2 = 读取抬头信息(GetConfig(EnumsRes.ConfigKey.kShopWechat), head2, attText: "  Wechat: ");
            }
            else if (options.Head2 != null)
            {
                // A caller-given Head2 replaces head2 entirely instead of being appended.
                head2 = options.Head2;
            }
            else if (Guid != null && CompanyName == null)
            {
                head2 = "WeChat: " + Guid;
            }
            else if (CompanyName != null)
            {
                head2 = "WeChat: " + CompanyName;
            }
        }

        /// <summary>
        /// Appends attText, then item, then a newline when CRLF is true, and only when item is not
        /// blank; for example item "Madrid" with attText "," turns "Calle 1" into "Calle 1,Madrid".
        /// A blank item leaves head as it was, null included.
        /// </summary>
        private string 读取抬头信息(string item,string head,bool CRLF=false,string attText="")
        {
            if (!string.IsNullOrWhiteSpace(item)) head = head + attText + item + (CRLF ? Environment.NewLine : "");
            return head;
        }

        #endregion 打印小票
    }
}
