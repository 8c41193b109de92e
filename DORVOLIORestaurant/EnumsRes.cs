/*
 * Holds the two enums whose member names the program stores: PrintType marks what order lines
 * still need printing, and ConfigKey names configuration entries. DescriptionAttribute gives some
 * PrintType members a Spanish label; members without one have no label to read.
 */
using System.ComponentModel;

namespace DORVOLIO.Restaurant
{
    /// <summary>
    /// The names of these members are stored data: PrintType names are written to
    /// [Order Details].Action, ConfigKey names are the keynames of configWeb. Renaming one
    /// loses what is stored under it.
    /// </summary>
    public static class EnumsRes
    {
        /// <summary>
        /// Member order sets only the numeric values; since names are what is stored, a new member
        /// can be placed anywhere without touching stored rows.
        /// </summary>
        public enum PrintType
        {
            /// <summary>
            /// First member, so its value is 0, the value of any PrintType left unset.
            /// </summary>
            不限,
            /// <summary>
            /// 结账单 and 打印账单211ESC_POS文本生成 share the label Cuenta, as Cook and 厨房 share Cocina, so
            /// mapping a label back to a member gives more than one match.
            /// </summary>
            [Description("Cuenta")]
            结账单,
            Invoice,
            [Description("Cocina")]
            Cook,
            [Description("Cocina II")]
            Cook2,
            [Description("Barra")]
            Bar,
            [Description("Cuenta")]
            打印账单211ESC_POS文本生成,
            [Description("Factura")]
            专用电子发票打印,
            [Description("Cocina")]
            厨房,
            [Description("Cocina II")]
            厨房II,
            [Description("Cocina III")]
            厨房III,
            [Description("Barra")]
            吧台,
            /// <summary>
            /// These last members, like 不限 and Invoice, carry no Description, so code reading the
            /// attribute finds none for them.
            /// </summary>
            打印当日报表,
            预览小票ESC_POS格式,
            打印电子发票,
            Whatsapp,
            AllPrinters
        }

        /// <summary>
        /// Each keyname must stay unique and spelled exactly as stored, Chinese names included,
        /// because lookups go by the member's name.
        /// </summary>
        public enum ConfigKey
        {
            CloudPrintToken,
            CloudPrintRelayUrl,
            ADA501AAAA,
            TicketTaxDouble,
            一键清台需记录历史,
            启用厨单分组打印,
            菜单编码分组排序,
            启用厨单打印,
            仅打印一个类型的厨单,
            出菜口打印机名,
            出菜口打印语言方向中文,
            kHead1,
            kDateLabel,
            kPrintRow102,
            kReceiptTape,
            kCut,
            kPrintCopies,
            kPrintPart1,
            kPrintPart0,
            kPrintSingleProduct,
            kPrintCook2,
            kKitchenOnly,
            kPrintCook1,
            kPrintCook3,
            kPrintBar1,
            kPrintProductGroup,
            kMergeNoTax,
            kFacturaSimpLabel,
            kFacturaLabel,
            kShowKitchenOrder,
            kColQuantity,
            kColProduct,
            kColPrice,
            kColTotal,
            kPrintPart1Sum,
            kPrintPart0Sum,
            kShowTaxRate,
            kSubTotalLabel,
            kPrintCallNoInitialing,
            kCallNoInitialing,
            kTakeawayVer2,
            kTakeawayVer2Length,
            kTakeawayCustomer,
            kCustomer,
            kPhone,
            kFoot1,
            kFoot2,
            kFoot3,
            kShopName,
            kShopCompany,
            kShopCif,
            kShopAddress,
            kShopCity,
            kShopPostalCode,
            kShopPhone,
            kShopWechat,
            仅小票打印机打印XXXXXXX,
            全局_服务税百分比10,
            小票打印机30Cpl打印工作单15,
            启用发票专用打印机,
            PrintInvoiceLabel,
            BAITipoFactura,
            BAIIVA,
            PrnCnfigCustomDate,
            PrnCnfigDate,
            PrintPreBill,
            PrintInvoiceNo,
            PrintOrderNo,
            PrintTaxID,
            PrnDetailTitle1,
            PrnDetailTitle2,
            PrnDetailTitle3,
            PrnDetailTitle4,
            SeparateStringNotSole,
            SeparateStringPartition,
            IsTax,
            PrnOriginalFee,
            PrnCnfigDiscount,
            PrnCnfigTotal,
            OrderNoInPrint,
            OrderNoInPrintName,
            PrintOrderCopy
        }
    }
}
