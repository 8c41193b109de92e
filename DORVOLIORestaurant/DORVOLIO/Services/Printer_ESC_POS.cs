/*
 * Builds ESC/POS command strings for receipts, barcodes, QR codes and bit-image logos, and sends
 * them to a printer over one of several transports. The void text helpers append to the shared
 * static OutputData buffer. A caller therefore resets it to "", calls Initialize, adds sections,
 * then passes the buffer to ESC_POS_Write; Prn_txt and PrnTicket follow this order. ESC_POS_Write
 * runs TransESpos and then routes on the printer string. Names containing a double backslash go
 * through a temp file and print.exe. Names with two or more dots go to SocketPrn over TCP.
 * Anything else is opened as a device through GetHandle, which resolves USB instance IDs in the
 * registry with ReadPrnGUIDKey. Most paths report results as strings starting "OK" or "ERR:"
 * instead of throwing.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.NetworkInformation;
using System.Net.Sockets;
using System.Text;
using Microsoft.Win32;
using Microsoft.Win32.SafeHandles;
using System.Runtime.InteropServices;
using System.Collections;
using System.Collections.Generic;
using DORVOLIO.Restaurant;
using System.Drawing;
using System.IO.Ports;

namespace DORVOLIO.Services
{
    public partial class Printer_ESC_POS
    {
        #region 物理端口API227
        /// <summary>
        /// Access, attribute and disposition values passed to the CreateFileW import below.
        /// GENERIC_READ needs unchecked because 0x80000000 is larger than int.MaxValue.
        /// </summary>
        public const int GENERIC_WRITE = 0x40000000;
        public const int GENERIC_READ = unchecked((int)0x80000000);
        public const int GENERIC_ALL = 0x10000000;
        public const int FILE_ATTRIBUTE_NORMAL = 0x80;
        public const int OPEN_EXISTING = 3;
        #endregion 

        #region ESC/POS Universal Command 命令
        /* ESC/POS Universal Command */

        public static string AppTempPath = Path.Combine(Path.GetTempPath(), "AlteTro");
        /// <summary>
        /// Every job routed to a shared printer overwrites this one file, and print.exe then reads
        /// it. ESC_POS_Write creates the parent folder first when it is missing.
        /// </summary>
        public static string PrnfilePath = Path.Combine(Path.GetTempPath(), @"AlteTro", @"prnfile.txt");

        /// <summary>
        /// Control characters kept as one-character strings, so commands are built by plain string
        /// concatenation. Chr turns each code into its char; for example Chr(27) gives ESC.
        /// </summary>
        public static string ESC = Chr(27); //chr(27) ESC  chr(64)@
        public static string GS = Chr(29);
        public static string NUL = Chr(0);
        public static string LF = Chr(10);
        public static string FS = Chr(28);
        public static string FF = Chr(12);
        public static string DLE = Chr(16);
        public static string EOT = Chr(4);

        /// <summary>
        /// Line ending used between ticket lines and by Trans for every line-break marker it
        /// recognises.
        /// </summary>
        public const string CRLF = "\r\n";
        /// <summary>
        /// GS V followed by CUT_FULL (65) and 49. CUT_FULL is a const, so its value is available
        /// here even though it is declared further down.
        /// </summary>
        public static string Prn_Cut = GS + "V" + Chr(CUT_FULL) + Chr(49);

        /// <summary>
        /// Shared buffer that every void helper (Initialize, SelectPrintMode, SetTextSize,
        /// SetJustification, Text, Cut, Feed and the section helpers) appends to. It keeps its
        /// content between calls until a caller sets it back to "".
        /// </summary>
        private static string OutputData = "";


        /// <summary>
        /// Sent as the mode byte after GS V. Cut() uses CUT_FULL together with a line count of 3.
        /// </summary>
        public const int CUT_FULL = 65;
        public const int CUT_PARTIAL = 66;

        public const int FONT_A = 0;
        public const int FONT_B = 1;
        public const int FONT_C = 2;

        public const int IMG_DEFAULT = 0;
        public const int IMG_DOUBLE_WIDTH = 1;
        public const int IMG_DOUBLE_HEIGHT = 2;

        public const int JUSTIFY_LEFT = 0;
        public const int JUSTIFY_CENTER = 1;
        public const int JUSTIFY_RIGHT = 2;

        /// <summary>
        /// Bit flags combined with OR into the single ESC ! byte. For example MODE_EMPHASIZED |
        /// MODE_DOUBLE_HEIGHT = 8 + 16 = 24.
        /// </summary>
        public const int MODE_FONT_A = 0;
        public const int MODE_FONT_B = 1;
        public const int MODE_EMPHASIZED = 8;
        public const int MODE_DOUBLE_HEIGHT = 16;
        public const int MODE_DOUBLE_WIDTH = 32;
        public const int MODE_UNDERLINE = 128;

        /// <summary>
        /// QrCode adds ec and model to 48 (0x30) before sending them, so QR_ECLEVEL_M is sent as
        /// character code 49 and QR_MODEL_2 as 50.
        /// </summary>
        public const int QR_ECLEVEL_L = 0;
        public const int QR_ECLEVEL_M = 1;
        public const int QR_ECLEVEL_Q = 2;
        public const int QR_ECLEVEL_H = 3;
        public const int QR_MODEL_1 = 1;
        public const int QR_MODEL_2 = 2;
        public const int QR_MICRO = 3;

        public const int STATUS_PRINTER = 1;
        public const int STATUS_OFFLINE_CAUSE = 2;
        public const int STATUS_ERROR_CAUSE = 3;
        public const int STATUS_PAPER_ROLL = 4;
        public const int STATUS_INK_A = 7;
        public const int STATUS_INK_B = 6;
        public const int STATUS_PEELER = 8;

        public const int UNDERLINE_NONE = 0;
        public const int UNDERLINE_SINGLE = 1;
        public const int UNDERLINE_DOUBLE = 2;

        /// <summary>
        /// Sent as the type byte after GS k. BarCode and PrintTicketEscpos use BARCODE_CODE128 (73)
        /// with two prefix characters, Chr(123) and Chr(66), ahead of the data, and the length byte
        /// counts those two extra characters.
        /// </summary>
        public const int BARCODE_UPCA = 65;
        public const int BARCODE_UPCE = 66;
        public const int BARCODE_JAN13 = 67;
        public const int BARCODE_JAN8 = 68;
        public const int BARCODE_CODE39 = 69;
        public const int BARCODE_ITF = 70;
        public const int BARCODE_CODABAR = 71;
        public const int BARCODE_CODE93 = 72;
        public const int BARCODE_CODE128 = 73;

        public const int BARCODE_TEXT_NONE = 0;
        public const int BARCODE_TEXT_ABOVE = 1;
        public const int BARCODE_TEXT_BELOW = 2;

        public static string CFG_PrinterED = null;

        /// <summary>
        /// When not empty, PrintTicketEscpos appends this text as a Code128 barcode and then clears
        /// it, so it appears on one ticket only.
        /// </summary>
        public static string ParkingBarcodeExitTxt = "";

        /// <summary>
        /// Positional array: PrintTicketEscpos reads indexes 0 to 12 into header fields and joins
        /// indexes 2 and 3 with a space to form TaxNo. Reordering entries moves text to different
        /// header lines.
        /// </summary>
        public static readonly string[] TitleString = new string[] { "CompanyName", "CompanyName2", "NIF:", "TaxNo", "Address", "City", "Region", "PostalCode", "Phone", "Fax", "foot_txt", "foot_txt2", "foot_txt3" };

        /// <summary>
        /// Opens device paths such as LPT1, COM ports or USB symbolic links as file handles.
        /// Callers check IsInvalid on the result rather than catching an exception.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError = true, CharSet = CharSet.Auto, EntryPoint = "CreateFileW")]
        internal static extern SafeFileHandle CreateFileW(string lpFileName, int dwDesiredAccess, int dwShareMode, IntPtr lpSecurityAttributes, uint dwCreationDisposition, uint dwFlagsAndAttributes, SafeFileHandle hTemplateFile);


        /// <summary>
        /// Appends a four-byte command to the string passed in and returns the longer string. The
        /// ASCII encoder keeps these byte values below 0x80 as the same character codes.
        /// PrintTicketEscpos calls this after Details and before the trailing blank lines when
        /// prnTicketFootNvLogo is set.
        /// </summary>
        public static string PrnNVlogo(string strOutputData)
        {
            ASCIIEncoding ascii = new ASCIIEncoding();
            strOutputData = strOutputData + ascii.GetString(new Byte[] { 0x1C, 0x70, 0x01, 0x00 }); // 代表打印nv logo
            return strOutputData;
        }
        #endregion ESC/POS USB磁盘编程
        /// <summary>
        /// Returns "" for empty content, so no centering command is emitted either. height is
        /// inserted as text, so the default "2" sends the character '2' rather than byte 2, and
        /// attChr goes in raw before GS k. Example: content "12345" gives a length byte of 5 + 2 =
        /// 7. The printer stays centered afterwards, so following text needs its own justification
        /// command.
        /// </summary>
        public static string BarCode(string Content,string attChr="", int BARCODE_type= BARCODE_CODE128, string height= "2")
        {
            if (string.IsNullOrEmpty(Content)) return "";
            string res = ESC + "a" + Chr(JUSTIFY_CENTER);
            res = res + GS + "H" + height + attChr + GS +"k" + Chr(BARCODE_type) + Chr(Content.Length+2) + Chr(123) + Chr(66) + Content;
            return res;
        }

        /// <summary>
        /// Does nothing unless a non-null image is passed and a file exists at bitmapPath. It packs
        /// each row of a 384-pixel-wide image into 48 bytes, where a pixel with brightness below
        /// 0.5 sets its bit, writes a height header, and then writes the rows one byte at a time
        /// through _writeByte.
        /// </summary>
        public void PrintImage(string bitmapPath, Bitmap image = null)
        {
            if(image == null || !File.Exists(bitmapPath)) return;

            if (image == null)
                image = new Bitmap(bitmapPath);

            int width = image.Width;
            int height = image.Height;
            // Indexed as [byte column, row]. Only the first width/8 entries of each row are filled
            // and sent.
            byte[,] imagedata = new byte[width, height];

            // Size is checked before any pixel is read or any byte is written, so a rejected image
            // emits nothing.
            if (width != 384 || height > 65635)
            {
                throw new Exception("Image width must be 384px, height cannot exceed 65635px.");
            }
            // If a pixel is dark - print the dot
            for (int i = 0; i < image.Height; i++)
            {
                for (int k = 0; k < image.Width / 8; k++)
                {
                    imagedata[k, i] = 0;

                    for (byte j = 0; j < 8; j++)
                    {
                        if (image.GetPixel(k * 8 + j, i).GetBrightness() < 0.5)
                        {
                            // The leftmost pixel of each group of eight goes into bit 0. If pixels
                            // 0 and 3 of a group are dark, the byte is 1 + 8 = 9.
                            imagedata[k, i] += (byte)(0x1 << j);
                        }
                    }
                }
            }

            // Print Bitmap

            // LSB first
            _writeByte(0x12);
            _writeByte((byte)'v');
            // The height goes out as two bytes, low byte first. For example 600 rows are sent as
            // 0x58 and then 0x02.
            _writeByte((byte)(height & 0xff));
            _writeByte((byte)((height >> 8) & 0xff));

            // Print bitmap
            for (int i = 0; i < height; i++)
            {
                // A 100 ms pause before each row means a 200-row image takes at least 20 seconds
                // to emit.
                System.Threading.Thread.Sleep(100);
                for (int k = 0; k < width / 8; k++)
                {
                    _writeByte(imagedata[k, i]);
                }
            }
        }

        /// <summary>
        /// Dots is stored row by row: the dot at (x, y) is at index y * Width + x, and true means a
        /// printed (dark) dot.
        /// </summary>
        public class BitmapData
        {
            public BitArray Dots
            { get; set; }

            public Int32 Height
            { get; set; }

            public Int32 Width
            { get; set; }
        }

        /// <summary>
        /// Resamples the image to 570 dots wide by nearest-neighbour lookup, scaling the height by
        /// the same factor, and thresholds each dot on weighted luminance. Example: a 285x100 image
        /// gives scale 2.0, a 570x200 dot grid, and each source pixel covers 2x2 dots. Wider images
        /// are shrunk the same way. The bitmap is disposed by the using block, and Image.FromFile
        /// throws if the file cannot be loaded.
        /// </summary>
        public static BitmapData GetBitmapData(string bmpFileName)
        {
            using (var bitmap = (Bitmap)Image.FromFile(bmpFileName))
            {
                var threshold = 127;
                var index = 0;
                var MaxWidth = 570.0;
                double scale = MaxWidth / bitmap.Width;
                int xHeight = (int)(bitmap.Height * scale);
                int xWidth = (int)(bitmap.Width * scale);
                var dimensions = xWidth * xHeight;
                var dots = new BitArray(dimensions);

                for (var y = 0; y < xHeight; y++)
                {
                    for (var x = 0; x < xWidth; x++)
                    {
                        // Maps the output dot back to its source pixel by dividing by scale and
                        // truncating. This keeps _x below bitmap.Width for every x below xWidth.
                        var _x = (int)(x / scale);
                        var _y = (int)(y / scale);
                        var color = bitmap.GetPixel(_x, _y);
                        // Weighted luminance from the colour channels. Pure red (255, 0, 0) gives
                        // 76, which is below the threshold of 127, so it prints as a dot; white
                        // gives 255 and stays blank.
                        var luminance = (int)(color.R * 0.3 + color.G * 0.59 + color.B * 0.11);
                        dots[index] = (luminance < threshold);
                        index++;
                    }
                }

                return new BitmapData()
                {
                    Dots = dots,
                    Height = (int)(bitmap.Height * scale),
                    Width = (int)(bitmap.Width * scale)
                };
            }
        }

        private void _writeByte(Byte valueToWrite)
        {
            var testArray = new[] { valueToWrite };
        }


        /// <summary>
        /// Returns null when the file is missing. Otherwise it converts the image into 24-dot-high
        /// ESC * bands: a reset and a 24-dot line spacing first, one band per loop pass, then line
        /// spacing set back to 30. The 24-dot spacing makes each band sit directly below the
        /// previous one with no white gap. The bytes are returned as a string decoded with
        /// Encoding.Default.
        /// </summary>
        public static string GetLogo(string bitmapPath)
        {
            string strOutputData = "";
			if (!File.Exists(bitmapPath)) return null;
            var data = GetBitmapData(bitmapPath);
            BitArray dots = data.Dots;
            // BitConverter gives the bytes in machine order; on little-endian Windows width[0] is
            // the low byte. For example 570 gives 0x3A and 0x02.
            byte[] width = BitConverter.GetBytes(data.Width);

            int offset = 0;
            MemoryStream stream = new MemoryStream();
            BinaryWriter writer = new BinaryWriter(stream);
            // Every char written here is below 0x80, so the BinaryWriter's default UTF-8 encoding
            // writes each as exactly one byte.
            writer.Write((char)0x1B);
            writer.Write('@');
            writer.Write((char)0x1B);
            writer.Write('3');
            writer.Write((byte)24);

            //write header data

            while (offset < data.Height)
            {

                // Each band header is ESC * 33 followed by the width as low and high bytes, then
                // Width x 3 column bytes.
                writer.Write((char)0x1B);
                writer.Write('*');         // bit-image mode
                writer.Write((byte)33);    // 24-dot double-density
                writer.Write(width[0]);  // width low byte
                writer.Write(width[1]);  // width high byte

                for (int x = 0; x < data.Width; ++x)
                {
                    for (int k = 0; k < 3; ++k)
                    {
                        byte slice = 0;
                        for (int b = 0; b < 8; ++b)
                        {
                            // offset is always a multiple of 24, so offset / 8 is the band number
                            // times 3. Example: offset 24, k = 1, b = 2 gives y = (3 + 1) * 8 + 2
                            // = 34.
                            int y = (((offset / 8) + k) * 8) + b;
                            // Calculate the location of the pixel we want in the bit array.
                            // It'll be at (y * width) + x.
                            int i = (y * data.Width) + x;
                            // If the image is shorter than 24 dots, pad with zero.
                            bool v = false;
                            // Dots past the end of the array, in the last band of an image whose
                            // height is not a multiple of 24, stay false and print white.
                            if (i < dots.Length)
                            {
                                v = dots[i];
                            }
                            // The top dot of each 8-dot slice goes into bit 7: b = 0 sets 0x80 and
                            // b = 7 sets 0x01.
                            slice |= (byte)((v ? 1 : 0) << (7 - b));
                        }
                        writer.Write(slice);
                    }
                }
                // A band covers 24 rows. The newline prints the band and advances by the 24-dot
                // line spacing set earlier.
                offset += 24;
                writer.Write('\n');
            }
            // Restore the line spacing to the default of 30 dots.
            writer.Write((char)0x1B);
            writer.Write('3');
            writer.Write((byte)30);

            writer.Flush();
            byte[] bytes = stream.ToArray();
            // strOutputData is still "" at this point, so the result is only the converted image
            // commands.
            return strOutputData + Encoding.Default.GetString(bytes);
        }

        /// <summary>
        /// Always centers first and leaves the printer centered. With makemodel == 1 it emits exact
        /// byte frames for model, module size, error level, store and print. Any other value builds
        /// the same five GS ( k commands through wrapperSend2dCodeData. Returns "" for empty
        /// content.
        /// </summary>
        public static string QrCode(string Content, int size= 5 ,int ec = QR_ECLEVEL_L, int model = QR_MODEL_2,int makemodel=0)
        {
            if (string.IsNullOrEmpty(Content)) return "";
            string res = ESC + "a" + Chr(JUSTIFY_CENTER);
            if (makemodel == 1)
            {
                // Latin-1 maps every byte value 0x00 to 0xFF to the char with the same code, so
                // each frame byte survives unchanged as a string character.
                Encoding LATIN1 = Encoding.GetEncoding("ISO-8859-1");

                // The store command's length counts Content plus its three fixed bytes (0x31,
                // 0x50, 0x30). A 20-character content gives len 23, sent as bytes 23 and 0; 300
                // characters give len 303, sent as 47 and 1.
                int len = Content.Length + 3;
                byte cmds1 = (byte)(len % 256);
                byte cmds2 = (byte)(len / 256);

                res += LATIN1.GetString(new byte[] { 0x1d, 0x28, 0x6b, 0x04, 0x00, 0x31, 0x41, (byte)(0x30 + model), 0x00 });
                // QR Code: Select the modulesize
                res += LATIN1.GetString(new byte[] { 0x1d, 0x28, 0x6b, 0x03, 0x00, 0x31, 0x43, (byte)(size) });

                // QR Code: Select the error correction level
                res += LATIN1.GetString(new byte[] { 0x1d, 0x28, 0x6b, 0x03, 0x00, 0x31, 0x45, (byte)(0x30 + ec) });
                // QR Code: Store the data in the symbol storage area
                res += LATIN1.GetString(new byte[] { 0x1d, 0x28, 0x6b, cmds1, cmds2, 0x31, 0x50, 0x30 });
                // Content is appended as characters, so the length above counts UTF-16 chars, not
                // the bytes produced later when the string is encoded for sending.
                res += Content;
                // QR Code: Print the symbol data in the symbol storage area
                res += LATIN1.GetString(new byte[] { 0x1d, 0x28, 0x6b, 0x03, 0x00, 0x31, 0x51, 0x30 });
                return res;
            }
            else
            {
                // cn = 1 is written as the text "1" (0x31) by wrapperSend2dCodeData, which matches
                // the 0x31 byte in the makemodel == 1 frames.
                int fn = 1;

                res = res + wrapperSend2dCodeData(Chr(65), fn, Chr(48 + model) + Chr(0), "");
                //指定模组的尺寸

                res = res + wrapperSend2dCodeData(Chr(67), fn, Chr(size), "");

                //选择QR码的纠错等级
                res = res + wrapperSend2dCodeData(Chr(69), fn, Chr(48 + ec), "");
                //储存符号数据到符号存贮区域

                res = res + wrapperSend2dCodeData(Chr(80), fn, @Content, "0");
                //列印符号数据
                res = res + wrapperSend2dCodeData(Chr(81), fn, "", "0");
            }
            return res;
        }
        /// <summary>
        /// Produces GS ( k, then the two-byte parameter length, then cn as text, the function
        /// character fn, m, and data. The length counts data, m and the two characters cn and fn.
        /// Example: the model call passes two data chars and an empty m, giving 2 + 0 + 2 = 4, the
        /// same length the byte frame path sends. A 20-char store with m "0" gives 20 + 1 + 2 = 23.
        /// </summary>
        public static string wrapperSend2dCodeData(string fn, int cn, string data = "", string m = "")
        {
            string par = intLowHigh(data.Length + m.Length + 2, 2);
            return GS + "(k" + par + cn.ToString() + fn + m + data;
        }
        /// <summary>
        /// Writes input as length bytes, least significant first. Example: intLowHigh(300, 2) gives
        /// Chr(44) followed by Chr(1). With length 2, any value of 65536 or more keeps only its two
        /// low bytes.
        /// </summary>
        private static string intLowHigh(int input, int length)
        {
            string outp = ""; //# empty
            for (int pos = 0; pos <= length - 1; pos++)
            {
                outp += Chr(input % 256);
                input = input / 256;
            }
            return outp;
        }


        /// <summary>
        /// 通过打印机usb名称读取GUID键 Registry Key
        /// </summary>
        /// <param name="UsbName"></param>
        /// <returns></returns>
        public static string ReadPrnGUIDKey(string UsbName)
        {
            try
            {
                String UsbName_SAVE = UsbName;
                string keys = "";

                //USB\VID_0519&PID_2012\5&323C64EA&0&1
                UsbName = "##?#" + UsbName.Replace('\\', '#');

                RegistryKey prnkey = null;
                // The key is opened with write access. Without enough rights this throws, and the
                // outer catch turns that into the administrator message.
                prnkey = Registry.LocalMachine.OpenSubKey(@"SYSTEM\CurrentControlSet\Control\DeviceClasses", true);
                if (prnkey.SubKeyCount > 0)
                {
                    string[] key_name = null;
                    //获取子项名，返回类型数组
                    key_name = prnkey.GetSubKeyNames();
                    for (int i = 0; i <= key_name.GetLength(0) - 1; i++)
                    {
                        prnkey = Registry.LocalMachine.OpenSubKey(@"SYSTEM\CurrentControlSet\Control\DeviceClasses\" + key_name[i], true);
                        if (prnkey.SubKeyCount > 0)
                        {
                            string[] sub_node = null;
                            //获取子项名，返回类型数组
                            sub_node = prnkey.GetSubKeyNames();
                            for (int k = 0; k <= sub_node.GetLength(0) - 1; k++)
                            {
                                if (sub_node[k].IndexOf(UsbName) != -1)
                                {
                                    // The SymbolicLink value sits in the "#" subkey under each
                                    // matching interface instance.
                                    string LPTkeyname = prnkey.Name + "\\" + sub_node[k] + @"\#";
                                    keys = Registry.GetValue(LPTkeyname, "SymbolicLink", "")?.ToString() ?? "";
                                    SafeFileHandle handleValue2 = null;
                                    try
                                    {
                                        // Share mode 0 asks for exclusive access. If another
                                        // process holds the port, the handle is invalid and the
                                        // scan goes on to the next match.
                                        handleValue2 = CreateFileW(keys, GENERIC_ALL, 0, IntPtr.Zero, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, new SafeFileHandle(IntPtr.Zero, true));
                                        if (!handleValue2.IsInvalid)
                                        {
                                            // The handle only proves the path opens. It is closed
                                            // before returning, and GetHandle opens the path
                                            // again.
                                            handleValue2.Dispose();
                                            return keys;
                                        }
                                    }
                                    catch (Exception ex)
                                    {

                                    }
                                }
                            }
                        }
                    }
                }

                //读取键值
                string usbkeyname = @"HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Enum\" + UsbName_SAVE + @"\Device Parameters";
                // Registry.GetValue returns null when the key itself is missing, which produces
                // the literal string "NULL". When only the value is missing, the "" default is
                // used and the method returns "".
                keys = Registry.GetValue(usbkeyname, "SymbolicName", "")?.ToString();
                if (keys == null)
                {
                    return "NULL";
                }


                if (keys.Length > 0)
                {
                    SafeFileHandle handleValue = null;
                    try
                    {
                        handleValue = CreateFileW(keys, GENERIC_READ | GENERIC_WRITE, 0, IntPtr.Zero, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, new SafeFileHandle(IntPtr.Zero, true));
                        if (handleValue.IsInvalid)
                        {
                            // Keeps the path up to and including the first '}'. If there is no
                            // '}', IndexOf returns -1 and the result is "".
                            keys = keys.Substring(0, keys.IndexOf("}") + 1);
                            //COM 
                            handleValue = CreateFileW(keys, GENERIC_READ | GENERIC_WRITE, 0, IntPtr.Zero, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, new SafeFileHandle(IntPtr.Zero, true));
                            if (handleValue.IsInvalid)
                            {
                                // The "FALSE" suffix marks that neither the full nor the shortened
                                // path could be opened.
                                return keys + "FALSE";
                            }
                            return keys;
                        }
                        else
                        {
                            return keys;
                        }
                    }
                    catch (Exception ex)
                    {
                    }
                    finally
                    {
                        // Runs on every return from the try, so each path handed back has already
                        // been closed.
                        handleValue?.Dispose();
                    }
                }
                return keys;
            }
            catch (Exception ex)
            {
                // Every failure, including the registry access errors above, comes out as a new
                // Exception whose message starts with "ERR:". GetHandle's catches recognise that
                // prefix and rethrow it with the printer name in front.
                throw new Exception("ERR:Use Administrator execute POS." + Environment.NewLine + "使用管理员权限执行本程序." + Environment.NewLine + ex.Message);
            }
        }

        /// <summary>
        /// Replaced with a fresh list on each ListAllPorts call, so it always holds only the most
        /// recent enumeration.
        /// </summary>
        public static List<string> LocalPorts = new List<string>();

        public static List<String> ListAllPorts()
        {
            LocalPorts = new List<string>();
            // Reads how many USB printers the usbprint service has enumerated. The "0" default
            // applies when the value is missing.
            string cnt = Registry.GetValue(@"HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\usbprint\Enum", "Count", "0")?.ToString();
            if (cnt.IsNum() && cnt.ToInt() > 0)
            {
                for (int i = 0; i <= Convert.ToInt32(cnt) - 1; i++)
                {
                    // Each numbered value holds one instance ID. Entries starting with USB\VID are
                    // later sent by GetHandle through ReadPrnGUIDKey.
                    string usbname = Registry.GetValue(@"HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\usbprint\Enum", i.ToString(), "0")?.ToString();
                    LocalPorts.Add(usbname ?? "");
                }
            }
            // Order in the list: USB instance IDs, serial ports, fixed parallel and share names,
            // then the first two entries of G.CFG_PrinterNet. G.CFG_PrinterNet must have at least
            // two entries, or indexing throws.
            LocalPorts.AddRange(SerialPort.GetPortNames());
            LocalPorts.Add("LPT1"); //本机并口
            LocalPorts.Add("LPT2"); //本机并口
            LocalPorts.Add("USB");
            // Names that start with a double backslash are routed by ESC_POS_Write to print.exe
            // instead of being opened as devices.
            LocalPorts.Add("\\\\网络打印机");
            LocalPorts.Add("\\\\127.0.0.1\\x");
            LocalPorts.Add("\\\\127.0.0.1\\LPT1");
            LocalPorts.Add(G.CFG_PrinterNet[0]);
            LocalPorts.Add(G.CFG_PrinterNet[1]);

            return LocalPorts;
        }

        /// <summary>
        /// Translates the commands, then picks a transport from the printer string: share names
        /// through a temp file and print.exe, names with two or more dots over TCP port 9100 unless
        /// a ":port" suffix is given, and everything else as a device through ESC_POS_WriteD.
        /// commands must be non-null, because TransESpos runs before the empty-printer check and
        /// outside the try.
        /// </summary>
        public static string ESC_POS_Write(string commands, string printer, bool PRINT_PREVIEW = false, byte[] buffer = null)
        {
            string res = "OK";
            commands = TransESpos(commands);
            if (string.IsNullOrEmpty(printer))
            {
                return "ERR:打印机名称为空";
            }

            // Preview returns the translated command string instead of "OK", so callers that check
            // for "ERR:" see the commands themselves.
            if (PRINT_PREVIEW)
            {
                return commands;
            }
            try
            {
                // For share names, anything from the first ':' onward is dropped, so
                // "\\host\share:1" becomes "\\host\share". The text is written as GB2312 and
                // print.exe /D: is run hidden; the method waits for it to exit and returns "OK"
                // whatever it reported.
                if (printer.IndexOf(@"\\", StringComparison.Ordinal) != -1)
                {
                    if (printer.IndexOf(":", StringComparison.Ordinal) > 0)
                    {
						string[] printerAry = printer.Split(':');
						printer = printerAry.Length > 0 && printerAry[0] != null ? printerAry[0] : printer;
					}
                    if (!Directory.Exists(AppTempPath))
                    {
                        Directory.CreateDirectory(AppTempPath);
                    }                                   
                    File.WriteAllText(PrnfilePath, commands, System.Text.Encoding.GetEncoding("GB2312"));

                    StartService("print.exe", " /D:" + printer + " " + PrnfilePath, Environment.SystemDirectory);

                    return "OK";
                }
                else if (printer.Split('.').Length > 2)
                {
                    res = SocketPrn(commands, printer, 9100, buffer);
                    if (res.StartsWith("ERR:")) return res;
                    return "OK";
                }
            }
            catch (Exception ex)
            {
                // Only exceptions whose message starts with "ERR:" return here. Any other
                // exception from the share or socket branch falls through and the job is retried
                // as a device write below.
                if (ex.Message.StartsWith("ERR:"))
                    return "ERR:" + printer + "," + Environment.NewLine + ex.Message.Replace("ERR:", "");
            }
            finally
            {
            }
            // Reached for names with no double backslash and fewer than two dots, such as LPT1,
            // COM ports or USB instance IDs. PRINT_PREVIEW is always false here, because preview
            // already returned.
            res = ESC_POS_WriteD(commands, printer, PRINT_PREVIEW, buffer);
            if(res.StartsWith("ERR:"))
                return "ERR:"+ printer + "," + Environment.NewLine + res.Replace("ERR:", "");

            return "OK";
        }

        /// <summary>
        /// Opens the port through GetHandle and writes the raw buffer first, then the command text
        /// encoded with Encoding.Default. Whitespace-only commands are skipped. Any exception,
        /// including a failed open, comes back as an "ERR:" string.
        /// </summary>
        public static string ESC_POS_WriteD(string commands, string printer, bool PRINT_PREVIEW = false, byte[] buffer = null)
        {
            try
            {
                if (string.IsNullOrEmpty(printer))
                {
                    return "ERR:打印机名称为空";
                }

                SafeFileHandle handleValue = GetHandle(printer);
                if (handleValue.IsInvalid)
                {
                    return "ERR:打开端口异常";
                }

                FileStream stream = new FileStream(handleValue, FileAccess.ReadWrite);
                StreamReader streamReader = new StreamReader(stream);
                StreamWriter streamWriter = new StreamWriter(stream, Encoding.Default);

                if (buffer != null)
                    stream.Write(buffer, 0, buffer.Length);
                if(!string.IsNullOrWhiteSpace(commands)) streamWriter.Write(commands);
                // Closing the writer flushes its buffered text to the port. It must come before
                // the stream is closed, or the text would be lost.
                streamWriter.Close();
                stream.Close();
            }
            catch (Exception ex)
            {
                return "ERR:没有连接打印机," + Environment.NewLine + ex.Message;
            }
            return "OK";
        }

        /// <summary>
        /// Starts the program hidden and blocks the caller until it exits. The working directory is
        /// set only when batUpPath is passed.
        /// </summary>
        public static void StartService(string batPath, string arguments = null, string batUpPath = null)
        {
            Process process1 = new Process();
            //设置要启动的应用程序
            process1.StartInfo.FileName = batPath;
            // 启动程序参数 
            if (arguments != null)
                process1.StartInfo.Arguments = arguments;
            if (batUpPath != null) process1.StartInfo.WorkingDirectory = batUpPath ?? AppDomain.CurrentDomain.BaseDirectory;
            //不显示程序窗口
            process1.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;

            process1.Start();
            process1.WaitForExit();
        }


        /// <summary>
        /// 获取打印机句柄
        /// </summary>
        /// <param name="printer"></param>
        /// <returns></returns>
        public static SafeFileHandle GetHandle(string printer)
        {
            SafeFileHandle handleValue = null;

            if (printer.IndexOf(":", StringComparison.Ordinal) > 0)
            {
				string[] printerAry = printer.Split(':');
				printer = printerAry.Length > 0 && printerAry[0] != null ? printerAry[0] : printer;
			}
            try
            {
                try
                {
                    if (printer.Length != 0)
                    {
                        if (printer.ToUpper().StartsWith(@"USB\VID"))
                        {
                            //调取GUID
                            printer = ReadPrnGUIDKey(printer);
                        }



                        handleValue = CreateFileW(printer, GENERIC_READ | GENERIC_WRITE, 0, IntPtr.Zero, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, new SafeFileHandle(IntPtr.Zero, true));
                    }

                }
                catch (Exception ex)
                {
                    if (ex.Message.StartsWith("ERR:")) throw new Exception(printer + "," + Environment.NewLine + ex.Message);
                }
                // handleValue is still null only when printer was empty or an exception came
                // before CreateFileW. In that case the parallel port is tried instead.
                if (handleValue == null) //因为是LPT1并口，所以USB口不是LPT1，如果handleValue==null，证明可能是USB
                    handleValue = CreateFileW("LPT1", GENERIC_ALL, 0, IntPtr.Zero, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL,
                        new SafeFileHandle(IntPtr.Zero, true));
            }
            catch (Exception ex)
            {
                if (ex.Message.StartsWith("ERR:")) throw new Exception(printer + "," + Environment.NewLine + ex.Message);
            }

            return handleValue;
        }

        /// <summary>
        /// 转换ESC POS字符
        /// </summary>
        /// <param name="strOutputData"></param>
        /// <returns></returns>
        public static string TransESpos(string strOutputData)
        {
            strOutputData = strOutputData.Replace("ñ", ESC + "R" + Chr(7) + "|" + ESC + "R" + Chr(0x00));
            strOutputData = strOutputData.Replace("Ñ", ESC + "R" + Chr(7) + @"\" + ESC + "R" + Chr(0x00));
            strOutputData = strOutputData.Replace("¡", ESC + "R" + Chr(7) + @"[" + ESC + "R" + Chr(0x00));
            strOutputData = strOutputData.Replace("¿", ESC + "R" + Chr(7) + @"]" + ESC + "R" + Chr(0x00));
            return strOutputData;
        }



        /// <summary>
        /// 转换ASCII码为对应的ASCII字母
        /// </summary>
        /// <param name="AsciiCode"></param>
        /// <returns></returns>
        public static string Chr(int AsciiCode) => Convert.ToChar(AsciiCode).ToString();

        /// <summary>
        /// Splits an optional ":port" suffix, resolves host names with DNS using the first address,
        /// and pings IP literals before connecting. It sends the raw buffer first and then the
        /// commands encoded as GB2312. Every exception is returned as "ERR:host,message".
        /// </summary>
        public static string SocketPrn(string commands, string ipadress1, int port = 9100, byte[] buffer = null)
        {
            try
            {
                if (ipadress1.IndexOf(":", StringComparison.Ordinal) > 0)
                {
                    // Convert.ToInt16 means ports above 32767 throw. The catch below turns that
                    // into an "ERR:" result.
                    port = Convert.ToInt16(ipadress1.Split(':')[1]);
                    ipadress1 = ipadress1.Split(':')[0];
                }
                IPEndPoint endPoint;
                // 创建IPEndPoint
                if (!IsCorrenctIP(ipadress1)) //域名
                {
                    IPHostEntry hostInfo = Dns.GetHostEntry(ipadress1); //域名部份
                    IPAddress[] address = hostInfo.AddressList;
                    //创建节点
                    endPoint = new IPEndPoint(address[0], port);
                }
                else
                {
                    // A failed ping returns an error right away, and no TCP connection is
                    // attempted.
                    IPStatus status = PingIP(ipadress1);
                    if (status == IPStatus.Success)
                    {
                        endPoint = new IPEndPoint(IPAddress.Parse(ipadress1), port);//如果是ip地址，直接创建IPEndPoint对象
                    }
                    else
                    {
                        // DestinationHostUnreachable gets a fixed Chinese message; any other
                        // status is reported by its enum name, for example "TimedOut".
                        string statusText = status switch
                        {
                            IPStatus.DestinationHostUnreachable => "IP地址无法连通",
                            _ => $"{status}"
                        };
                        return "ERR:" + ipadress1 + "," + statusText;
                    }
                }
                //在Socket连接前先进行Ping测试

                //创建Socket并连接到服务器
                Socket socket = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
                // 连接到服务器
                socket.Connect(endPoint);


                //发送数据  
                if (buffer != null)
                    socket.Send(buffer);
                if(!string.IsNullOrWhiteSpace(commands)) socket.Send(Encoding.GetEncoding("GB2312").GetBytes(commands));
                // 关闭Socket连接
                socket.Close();
                return "OK";
            }
            catch (Exception ex)
            {
                return "ERR:" + ipadress1 + "," + ex.Message;
            }
        }

        /// <summary>
        /// Ping IP
        /// </summary>
        /// <param name="host"></param>
        /// <returns></returns>
        public static IPStatus PingIP(string host)
        {
            Ping pingSender = new Ping();
            PingReply reply = pingSender.Send(host);
            if (reply.Status == IPStatus.Success)
            {
                Console.WriteLine("Address: {0}", reply.Address.ToString());
                Console.WriteLine("RoundTrip time: {0}", reply.RoundtripTime);
                Console.WriteLine("Time to live: {0}", reply.Options.Ttl);
                Console.WriteLine("Don't fragment: {0}", reply.Options.DontFragment);
                Console.WriteLine("Buffer size: {0}", reply.Buffer.Length);
            }
            else
            {
                Console.WriteLine("Address: {0}", reply.Status);
            }

            return reply.Status;
        }

        /// <summary>
        /// Regex.IsMatch is not anchored, so the pattern may match anywhere in the string.
        /// SocketPrn treats any true result as an IP literal and pings it instead of resolving it
        /// with DNS.
        /// </summary>
        public static bool IsCorrenctIP(string strIP)
        {
            string ip = @"(\d{1,2}|1 \d\d|2[0-4]\d|25[0-5])\.(\d{1,2}|1\d\d|2[0-4]\d|25[0-5])\.(\d{1,2}|1\d\d|2[0-4]\d|25[0-5])\.(\d{1,2}|1\d\d|2[0-4]\d|25[0-5])";
            if (System.Text.RegularExpressions.Regex.IsMatch(strIP, ip))
            {
                return true;
            }
            else
            {
                return false;
            }

        }

        /// <summary>
        /// After the pattern matches, this splits on '.' and compares the first four parts with
        /// 256. int.Parse throws when a part holds non-digits, for example "4:80" at the end.
        /// </summary>
        public static bool IsValidIP(string strIP)
        {
            if (System.Text.RegularExpressions.Regex.IsMatch(strIP, @"[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}"))//验证IP地址正则表达式          
            {
                string[] strIPNum = strIP.Split('.');//以"."分隔的IP地址       
                if (strIPNum.Length == 4 || strIPNum.Length == 6)
                {
                    if (int.Parse(strIPNum[0]) < 256 && int.Parse(strIPNum[1]) < 256 && int.Parse(strIPNum[2]) < 256 &&
                        int.Parse(strIPNum[3]) < 256)
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
                else
                {
                    return false;
                }
            }
            else
            {
                return false;
            }
        }

        #region ESC/POS Text
        /// <summary>
        /// 打印票据
        /// </summary>
        /// <param name="titleBig1"></param>
        /// <param name="title1"></param>
        /// <param name="txt1"></param>
        /// <param name="total1"></param>
        /// <param name="foot1"></param>
        /// <param name="CFG_Printer1"></param>
        /// <param name="port1"></param>
        /// <param name="footOption"></param>
        /// <param name="totalOption"></param>
        /// <param name="PrintCookFontSize"></param>
        /// <param name="beep"></param>
        /// <returns></returns>
        public static string Prn_txt(string titleBig1, string title1, string txt1, string total1, string foot1, string CFG_Printer1, string port1 = "9100", bool footOption = false, bool totalOption = false, bool PrintCookFontSize = false, bool beep = false)
        {
            try
            {
                OutputData = "";
                Initialize();
                if (beep)
                    OutputData += Beep(3, 1);  //指定数目的哔声

                if (titleBig1.Length > 0) Titlebig(titleBig1);
                if (title1.Length > 0) Title(title1);
                if (txt1.Length > 0) Txt(txt1);
                // totalOption selects TotalMin, at single width and double height, instead of
                // Total, at double width and double height.
                if (total1.Length > 0) if (totalOption) TotalMin(total1); else Total(total1);
                // Foot style precedence: footOption centers the foot; otherwise PrintCookFontSize
                // uses FootBig; otherwise Foot.
                if (foot1.Length > 0) if (footOption) FootCenter(foot1); else if (PrintCookFontSize) FootBig(foot1); else Foot(foot1);
                Feed(4);

                Cut(); //'切纸
                string res = ESC_POS_Write(OutputData, CFG_Printer1);
                if (res.StartsWith("ERR:")) return "Couldn't print to this printer: " + res + CRLF;
                return "Print sucess!";
            }
            catch
                (Exception ex)
            {
                return "Couldn't print to this printer: " + ex.Message + CRLF;
            }
        }
        /// <summary>
        /// 打印钱箱控制
        /// </summary>
        /// <param name="CFG_Printer1"></param>
        /// <returns></returns>
        public static string Prn_pulse(string CFG_Printer1)
        {
            try
            {
                Initialize();
                string res = ESC_POS_Write(Pulse(), CFG_Printer1);
                if (res.StartsWith("ERR:")) return "Couldn't pulse on this printer: " + res + CRLF;
                return "pulse sucess!";
            }
            catch (Exception ex)
            {
                return "Couldn't pulse on this printer: " + ex.Message + CRLF;
            }
        }
        
        /// <summary>
        /// Appends ESC @ without clearing anything. Callers set OutputData to "" first when they
        /// want a fresh job.
        /// </summary>
        public static void Initialize() => OutputData = OutputData + ESC + "@";

        /// <summary>
        /// The mode byte holds the MODE_ bit flags. For example MODE_EMPHASIZED | MODE_DOUBLE_WIDTH
        /// sends Chr(40).
        /// </summary>
        public static string SelectPrintModeD(int mode = MODE_FONT_A)
        {
            // mode is a value between 0 - 255 - select character mode
            return ESC + "!" + Chr(mode);
        }

        public static void SelectPrintMode(int mode = MODE_FONT_A) //FormatTextToHex
        {
            //ESC+STR_Format+STR_FontSizeWidth+STR_FontSizeHeight
            OutputData = OutputData + SelectPrintModeD(mode);
        }

        public static string SetTextBold(int mode = 1)
        {
            // (27) (69) 1 or 0 - turn on or off text bold mode
            // 1 = Boldifies the text
            // 0 = Removes boldification
            return ESC + "E" + Chr(mode);
        }
        /// <summary>
        /// Chr(33) is '!'. GS ! applies prn_LPTFont to this one line, and the trailing GS ! 0
        /// returns to normal size. PrintTicketEscpos builds the same sequence inline for
        /// CompanyName.
        /// </summary>
        public static string SetFontSize(string CompanyName, int prn_LPTFont)
        {
            return GS + Chr(33) + Chr(prn_LPTFont) + CompanyName + "\r\n" + GS + Chr(33) + Chr(0);
        }
        /// <summary>
        /// Width goes in the high nibble and height in the low nibble: 16 * (w - 1) + (h - 1).
        /// Examples: (1, 1) gives 0, (1, 2) gives 1, (2, 2) gives 17 and (2, 3) gives 18. A
        /// multiplier of 0 or less makes the value negative, and Chr then throws.
        /// </summary>
        public static string SetTextSizeD(int widthMultiplier, int heightMultiplier)
        {
            // Sets the text size
            // Max for WidthMultiplier is 7
            // Max HeightMultiplier is 7
            var multiplier = (Convert.ToInt16(Math.Pow(2, 4)) * (widthMultiplier - 1)) + (heightMultiplier - 1);
            return GS + "!" + Chr(multiplier);
        }

        public static void SetTextSize(int widthMultiplier, int heightMultiplier)
        {
            // Sets the text size
            // Max for WidthMultiplier is 7
            // Max HeightMultiplier is 7
            OutputData = OutputData + SetTextSizeD(widthMultiplier, heightMultiplier);
        }

        public static string SetJustificationD(int justification = JUSTIFY_LEFT)
        {
            // JUSTIFY_LEFT
            // JUSTIFY_CENTER
            // JUSTIFY_RIGHT
            // Justify = 0 left
            // Justify = 1 center
            // Justify = 2 right
            return ESC + "a" + Chr(justification);
        }
        public static void SetJustification(int justification = JUSTIFY_LEFT) //si no lleva los dos parametros en su llamada sera tomado cero
        {
            // JUSTIFY_LEFT
            // JUSTIFY_CENTER
            // JUSTIFY_RIGHT
            // Justify = 0 left
            // Justify = 1 center
            // Justify = 2 right
            OutputData = OutputData + SetJustificationD(justification);
        }
        public static void Text(string text1)
        {
            OutputData = OutputData + text1;
        }
        /// <summary>
        /// A one-argument call such as CutD(CUT_PARTIAL) binds to this overload, because it needs
        /// no default filled in. It sends GS V followed by the mode byte only.
        /// </summary>
        public static string CutD(int mode = 1)
        {
            // mode = CUT_PARTIAL 48 (66) 0x42
            // mode = CUT_FULL 48 (65) 0x41
            // Does not work with EPSON TM-T70II Printer

            return GS + "V" + Chr(mode);
        }
        /// <summary>
        /// Sends GS V with the mode and the lines byte. Cut() with no arguments produces GS V 65 3.
        /// </summary>
        public static string CutD(int mode = CUT_FULL, int lines = 3)
        {
            // mode = CUT_PARTIAL 48 (66) 0x42
            // mode = CUT_FULL 48 (65) 0x41
            // Does not work with EPSON TM-T70II Printer

            return GS + "V" + Chr(mode) + Chr(lines);
        }
        public static void Cut(int mode = CUT_FULL, int lines = 3)
        {
            // Does not work with EPSON TM-T70II Printer
            OutputData = OutputData + CutD(mode, lines);
        }

        /// <summary>
        /// Zero, one or negative line counts all send a single LF. Larger counts send ESC d n; for
        /// example Feed(4) sends ESC d 4.
        /// </summary>
        public static string FeedD(int lines = 1)
        {
            if (lines <= 1)
            {
                return LF;
            }

            return ESC + "d" + Chr(lines);  //ESC d n 打印并走纸n行
        }

        public static void Feed(int lines = 1)
        {
            // lines between 0 and 255
            OutputData = OutputData + FeedD(lines);
        }
        #endregion ESC/POS Text

        /// <summary>
        /// Leaves emphasis on and the size at single width, double height after the title. Text
        /// that follows keeps both until another helper changes them.
        /// </summary>
        public static void Titlebig(string text1)
        {
            SelectPrintMode(MODE_EMPHASIZED);// Emphasized + Font A
            SetTextSize(1, 2);
            SetJustification(JUSTIFY_CENTER);    // Text is Centered
            Text(Trans(text1));
            SetJustification(JUSTIFY_LEFT);    // Text is Left Justifie
        }
        /// <summary>
        /// Unlike Titlebig, this sets the print mode back to font A after the text. The size stays
        /// at 1x1.
        /// </summary>
        public static void Title(string text1)
        {
            SelectPrintMode(MODE_EMPHASIZED);// Emphasized + Font A
            SetTextSize(1, 1);
            SetJustification(JUSTIFY_CENTER);
            Text(Trans(text1));
            SelectPrintMode(MODE_FONT_A);
            SetJustification(JUSTIFY_LEFT);
        }

        /// <summary>
        /// "\\n" here is a backslash followed by n, which Trans turns into CRLF, so the text starts
        /// on a new line. It keeps whatever size the previous section set.
        /// </summary>
        public static void Txt(string text1)
        {
            Text(Trans("\\n" + text1));
            SelectPrintMode(MODE_FONT_A);
        }

        /// <summary>
        /// Prints at double width and height, right-aligned, then goes back to left alignment. The
        /// size stays 2x2 until the next section sets its own.
        /// </summary>
        public static void Total(string text1)
        {
            SetTextSize(2, 2);
            SetJustification(JUSTIFY_RIGHT);
            Text(Trans("\\n" + text1));
            SetJustification();

        }

        /// <summary>
        /// Single width, double height. Alignment is whatever the previous section left.
        /// </summary>
        public static void Foot(string text1)
        {
            SetTextSize(1, 2);
            Text(Trans("\\n" + text1));
        }

        /// <summary>
        /// Double width, triple height, chosen by Prn_txt and PrnTicket when PrintCookFontSize is
        /// set and footOption is not.
        /// </summary>
        public static void FootBig(string text1)
        {
            SetTextSize(2, 3);
            Text(Trans("\\n" + text1));
        }

        /// <summary>
        /// Same layout as Total but at single width, double height. It is chosen when totalOption
        /// is set.
        /// </summary>
        public static void TotalMin(string text1)
        {
            SetTextSize(1, 2);
            SetJustification(JUSTIFY_RIGHT);
            Text(Trans("\\n" + text1));
            SetJustification();

        }

        /// <summary>
        /// Leaves the printer centered. Cut follows directly in Prn_txt and PrnTicket, so nothing
        /// else is printed afterwards with that alignment.
        /// </summary>
        public static void FootCenter(string text1)
        {
            SetJustification(JUSTIFY_CENTER);
            SetTextSize(1, 1);
            Text(Trans("\\n" + text1));
        }

        /// <summary>
        /// The double-backslash form is replaced before the single one, so a literal \\n becomes
        /// one CRLF instead of a backslash followed by CRLF. "&lt;br&gt;" is replaced first.
        /// </summary>
        public static string Trans(string text)
        {
            text = text.Replace("<br>", CRLF).Replace(@"\\n", CRLF).Replace(@"\n", CRLF);
            return text;
        }

        /// <summary>
        /// pin + 48 sends the character '0' or '1'. Both durations are halved before sending, so
        /// the defaults 120 and 240 go out as 60 and 120. Keep each at 510 ms or less so the halved
        /// value fits in one byte.
        /// </summary>
        public static string Pulse(int pin = 0, int on_ms = 120, int off_ms = 240)
        {
            // Valid values are pin 0 and 1
            // on and off is in milliseconds

            return ESC + "p" + Chr(pin + 48) + Chr(on_ms / 2) + Chr(off_ms / 2);
        }


        /// <summary>
        /// Both counts go out as raw bytes after ESC B. Prn_txt uses (3, 1), and PrnTicket uses the
        /// caller's beep count with length 1.
        /// </summary>
        public static string Beep(int numberOfBeeps1to9 = 3, int lengthOfSound1to9 = 1)
        {
            return ESC + "B" + Chr(numberOfBeeps1to9) + Chr(lengthOfSound1to9);
        }
        /// <summary>
        /// Sends only the Beep() command. As in Prn_pulse, the ESC @ added by Initialize stays in
        /// OutputData.
        /// </summary>
        public static string Prn_Beep(string CFG_Printer1)
        {
            try
            {
                Initialize();
                string res = ESC_POS_Write(Beep(), CFG_Printer1);
                if (res.StartsWith("ERR:")) return "Couldn't Beep on this printer: " + res + CRLF;
                return "Beep sucess!";
            }
            catch (Exception ex)
            {
                return "Couldn't Beep on this printer: " + ex.Message + CRLF;
            }
        }


        /// <summary>
        /// On a thread-pool thread, beeps the second configured network printer and then, two
        /// seconds later, prints a sample ticket to it. It writes progress to the console. Callers
        /// cannot await it, so it returns at the first await.
        /// </summary>
        public static async void 测试网络打印机()
        {
            Console.WriteLine("-1.Start 测试网络打印机");
            string ads = await System.Threading.Tasks.Task.Run(() =>
            {
                System.Threading.Thread.Sleep(100);
                Prn_Beep(G.CFG_PrinterNet[1]);
                System.Threading.Thread.Sleep(2000);
                // The sample text includes ñ and Ñ, which exercise the TransESpos substitution.
                // The final true adds a three-beep command to the ticket.
                Prn_txt("Print test", "小票打印测试", "支持西班牙语特殊字符 ñ Ñ á é í ó ú Á É Í Ó Ú", "99.56", "Thank you", G.CFG_PrinterNet[1], "9100", false, false, false, true);
                return "-1.测试网络打印机完成";
            });
            Console.WriteLine(ads);
        }
        /// <summary>
        /// Builds the whole ticket in a local OutputData that hides the static buffer, so the
        /// shared buffer is left untouched. The order is: header chosen by PrnHead, Details with
        /// optional barcodes, optional NV logo, blank lines, then reset at the front and cut at the
        /// end. The result is ESC_POS_Write's "OK"/"ERR:" string, or "ERR:" with the exception
        /// message.
        /// </summary>
        public static string PrintTicketEscpos(string printer,
            string Details, DateTime date1, DateTime date2,
            bool TaxNoWW, string PrinterType = "SPR-350", int PrnOneLineWords=42, int prn_LPTFont=42, bool prnTicketFootNvLogo=false,int PrnHead=0,object multi_leng_str=null,string barcodeNo="",
            bool TicketPrintHead1 = false, bool PrnHead1 = false, bool PrnHead2 = false, bool PrnHead2WhenFac = false, bool PrnNifAlways = false, bool ValeUseOtherTicket = false, int NumericUpDownEndTicket = 4)
        {
            string CompanyName = TitleString[0];
            string CompanyName2 = TitleString[1];
            string TaxNo = $"{TitleString[2]} {TitleString[3]}";
            string Address = TitleString[4];
            string City = TitleString[5];
            string Region = TitleString[6];
            string PostalCode = TitleString[7];
            string Phone = TitleString[8];
            string Fax = TitleString[9];
            string foot_txt = TitleString[10];
            string foot_txt2 = TitleString[11];
            string foot_txt3 = TitleString[12];

            string date = "";
            // "hh" is the 12-hour clock, so an afternoon time prints as its 12-hour value.
            string hourAtual = $"  {DateTime.Now:hh:mm}";
            try { date = date1.ToString("d-M-yyyy"); }
            catch(Exception ex)
            { //其他西语
            }
            string date2_txt = "";
            try { date2_txt = date2.ToString("d-M-yyyy"); }
            catch (Exception)
            { //其他西语
            }
            if (date.IndexOf("0:00")>0)
            {
                date = date.Replace("0:00", hourAtual);
                date2_txt = date2_txt.Replace("0:00", hourAtual);
            }
            try
            {
                string OutputData = "";
                // Separator rules as wide as one printed line. With the default 42, each is 42
                // characters of '-' or '='.
                string ticket2Width = new String('-', PrnOneLineWords);
                string ticket3Width = new String('=', PrnOneLineWords);
                try
                {
                    // When TicketPrintHead1 is false, PrnHead becomes 5, which adds no header.
                    // Values matching no case, such as 3 or 4, also add only the blank line after
                    // the switch.
                    if (!TicketPrintHead1) { PrnHead = 5; }
                    switch (PrnHead)
                    {
                        case 0:
                            // CompanyName is printed at the prn_LPTFont size, then GS ! 0 returns
                            // to normal size, the same sequence SetFontSize builds.
                            if (PrnHead1) OutputData += GS + Chr(33) + Chr(prn_LPTFont) + CompanyName + CRLF + GS + Chr(33) + Chr(0);

                            if (PrnHead2)
                            {
                                // With PrnHead2WhenFac set, CompanyName2 is printed only on
                                // tickets where TaxNoWW is true. Otherwise it is printed whenever
                                // it is not empty.
                                if (PrnHead2WhenFac)
                                {
                                    if (TaxNoWW)
                                        if (!string.IsNullOrEmpty(CompanyName2))
                                            OutputData += CompanyName2 + CRLF;
                                }
                                else
                                {
                                    if (!string.IsNullOrEmpty(CompanyName2))
                                        OutputData += CompanyName2 + CRLF;
                                }
                            }

                            // The tax line appears when TaxNoWW is true or PrnNifAlways forces it.
                            if (TaxNoWW || PrnNifAlways)
                                OutputData += TaxNo + CRLF;
                            OutputData += Address + "," + City + CRLF + PostalCode + " " + Region + CRLF;
                            try
                            {
                                if (Phone.Length > 0) OutputData += "Tel_txt: " + Phone;
                            }
                            catch (Exception)
                            {
                            }
                            try
                            {
                                if (Fax.Length > 0) OutputData += "  Fax_txt: " + Fax;

                            }
                            catch (Exception)
                            {
                            }
                            OutputData += CRLF;
                            OutputData += ticket3Width + CRLF;

                            OutputData += "date_txt: " + date;
                            // When the two dates differ, hourAtual is removed from the whole
                            // header text built so far, and the line becomes "date_txt: <date1>  -
                            // <date2>".
                            if (date != date2_txt)
                            {
                                OutputData = OutputData.Replace(hourAtual, "") + "  -  " + date2_txt;
                            }
                            break;

                        case 1:

                            if (PrnHead1) OutputData += GS + Chr(33) + Chr(prn_LPTFont) + CompanyName + CRLF + GS + Chr(33) + Chr(0);

                            if (PrnHead2)
                            {
                                if (PrnHead2WhenFac)
                                {
                                    if (TaxNoWW)
                                        if (!string.IsNullOrEmpty(CompanyName2))
                                            OutputData += CompanyName2 + CRLF;
                                }
                                else
                                {
                                    if (!string.IsNullOrEmpty(CompanyName2))
                                        OutputData += CompanyName2 + CRLF;
                                }
                            }

                            break;
                        case 2:
                            if (PrnHead1) OutputData += GS + Chr(33) + Chr(prn_LPTFont) + CompanyName + CRLF + GS + Chr(33) + Chr(0);

                            if (PrnHead2)
                            {
                                if (PrnHead2WhenFac)
                                {
                                    if (TaxNoWW)
                                        if (!string.IsNullOrEmpty(CompanyName2))
                                            OutputData += CompanyName2 + CRLF;
                                }
                                else
                                {
                                    if (!string.IsNullOrEmpty(CompanyName2))
                                        OutputData += CompanyName2 + CRLF;
                                }
                            }
                            if (TaxNoWW || PrnNifAlways)
                                OutputData += TaxNo + CRLF;

                            break;
                        case 5:
                            break;
                    }
                    OutputData += CRLF;
                }
                catch (Exception)
                {
                }
                // A barcode is added only when Details contains one of the case-sensitive markers.
                // Both markers can be present, giving two barcodes. The "NO.COD." form also sends
                // GS w 2 to set the bar width.
                if (barcodeNo.Length > 0)
                {
                    if (Details.IndexOf("No.ser") != -1)
                    {
                        // The length byte counts barcodeNo plus the two prefix characters; for
                        // example "12345" gives 7.
                        Details +=
                            $"{CRLF}{GS}H2{GS}k{Chr(BARCODE_CODE128)}{Chr(barcodeNo.Length + 2)}{Chr(123)}{Chr(66)}{barcodeNo}";
                    }
                    if (Details.IndexOf("NO.COD.") != -1)
                    {
                        Details +=
                            $"{CRLF}{GS}H2{GS}w{Chr(2)}{GS}k{Chr(BARCODE_CODE128)}{Chr(barcodeNo.Length + 2)}{Chr(123)}{Chr(66)}{barcodeNo}";
                    }
                    if (!ValeUseOtherTicket)
                        barcodeNo = "";
                }

                if (ParkingBarcodeExitTxt.Length > 0)
                {
                    Details +=
                        $"{CRLF}{GS}H2{GS}w{Chr(2)}{GS}k{Chr(BARCODE_CODE128)}{Chr(ParkingBarcodeExitTxt.Length + 2)}{Chr(123)}{Chr(66)}{ParkingBarcodeExitTxt}";
                    // Cleared once it has been used, so the exit barcode appears on only the next
                    // ticket printed.
                    ParkingBarcodeExitTxt = "";
                }
                OutputData +=Details+ CRLF;

                string ResetPrinter = ESC + "@";

                string prn_End_Lines = "";
                try
                {
                    // The loop runs from 0 to NumericUpDownEndTicket inclusive, so the default 4
                    // adds five CRLFs. Two more CRLFs are added before the cut.
                    for (int m = 0; m <= NumericUpDownEndTicket; m++)
                    {
                        prn_End_Lines += CRLF;
                    }
                }
                catch (Exception)
                {
                }
                if (prnTicketFootNvLogo)
                {
                    OutputData = PrnNVlogo(OutputData);
                }
                // The reset goes in front of the header. The cut is GS V with byte 1, not the
                // CUT_FULL value Cut() uses.
                OutputData = ResetPrinter + OutputData + prn_End_Lines + CRLF + CRLF + GS + "V" + Chr(1);
                return ESC_POS_Write(OutputData, printer);
            }
            catch (Exception ex)
            {
                return "ERR:" + ex.Message;
            }
        }

        /// <summary>
        /// Same section order as Prn_txt, but null or whitespace sections are skipped, the beep
        /// count is set by the caller, and there is a second foot. It returns a status string
        /// together with the built OutputData, so the caller gets the commands on success and on
        /// failure.
        /// </summary>
        public static string[] PrnTicket(Rservice service=null, string titleBig1 = null, string title1 = null, string txt1 = null, string total1 = null, string foot1 = null, string printerName = null,
           string port1 = "9100", bool footOption = false, bool totalOption = false, bool printCookFontSize = false, int numberOfBeeps1to9 = 0
           ,string foot2=null)
        {
            try
            {
                OutputData = "";
                Initialize();

                if (numberOfBeeps1to9 > 0)
                    OutputData += Beep(numberOfBeeps1to9, 1);  //指定数目的哔声

                if (!string.IsNullOrWhiteSpace(titleBig1)) Titlebig(titleBig1);
                if (!string.IsNullOrWhiteSpace(title1)) Title(title1);
                if (!string.IsNullOrWhiteSpace(txt1)) Txt(txt1);
                if (!string.IsNullOrWhiteSpace(total1)) if (totalOption) TotalMin(total1); else Total(total1);
                if (!string.IsNullOrWhiteSpace(foot1)) if (footOption) FootCenter(foot1); else if (printCookFontSize) FootBig(foot1); else Foot(foot1);
                // foot2 follows footOption but ignores printCookFontSize, so it is never printed
                // at FootBig size.
                if (!string.IsNullOrWhiteSpace(foot2)) if (footOption) FootCenter(foot2); else Foot(foot2);
                Feed(4);

                Cut(); //'切纸

                // When CloudPrint is set, the commands go through it instead of a local port. They
                // are wrapped between ‰ markers after a config value read from service, which must
                // then be non-null. TransESpos is not applied on this path; the local path gets it
                // inside ESC_POS_Write.
                if (Rservice.CloudPrint != null)
                {
                    Rservice.CloudPrint.聊天($"‰prn‰{service.GetConfig(EnumsRes.ConfigKey.ADA501AAAA)}‰{OutputData}‰end");
                }
                else 
                {
                    string res = ESC_POS_Write(OutputData, printerName);
                    if (res.StartsWith("ERR:")) return new string[] { res, OutputData };
                }
                // The returned OutputData is the buffer as built, before ESC_POS_Write applies
                // TransESpos.
                return new string[] { "Print sucess!", OutputData };
            }
            catch
                (Exception ex)
            {
                return new string[] { "Couldn't print to this printer: " + ex.Message + System.Environment.NewLine , OutputData };
            }
        }

    }
}
