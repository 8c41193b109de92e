/*
 * Data access and settings for the restaurant back end, all going through the shared Startup.fsql
 * instance. Categories, customer groups and configWeb rows get plain read, insert, update and
 * delete methods that return affected-row counts. Settings are cached in a static JObject of
 * keyname to value text, which loadCfg refreshes once it is more than a minute old. When a typed
 * getter cannot convert a stored value, it rewrites both the database row and the cache, so the
 * next read converts directly. The file also builds DDL strings that are safe to rerun, decrypts
 * AES-encrypted resource strings, and wraps e-invoice HTTP calls and E_Invoice lookups.
 */
using DORVOLIO.Models;
using DORVOLIO.Models.Entity;
using DORVOLIO.Models.Restaurant;
using ESC_POS_USB_NET.Printer;
using FreeSql;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Threading.Tasks;
using DORVOLIO.TicketBAI;
using DORVOLIO.Services;
using Microsoft.Extensions.Configuration;

namespace DORVOLIO.Restaurant
{
    public partial class Rservice
    {
        /// <summary>
        /// Static, so one instance is shared by every Rservice. It stays null until
        /// InitCloudPrintService finds a cloud-print token.
        /// </summary>
        public static DORVOLIO.Services.CloudPrintService CloudPrint;
        #region 分类
        /// <summary>
        /// Runs a COUNT query on every read; nothing is cached.
        /// </summary>
        public long CategorieCount { get { return Startup.fsql.Select<ResCategories>().Count(); } }
        public List<ResCategories> LoadCategories()
        {
            // Orders by PrintGroup, then by CategoryID within each print group.
            return Startup.fsql.Select<ResCategories>().OrderBy(a=>a.PrintGroup).OrderBy(a => a.CategoryID).ToList();
        }

        public long DeleteCategories(int CategoryID)
        {
            // Returns 0 when no category has that ID.
            return Startup.fsql.Delete<ResCategories>().Where(a => a.CategoryID == CategoryID).ExecuteAffrows();
        }

        public long AddCategories(ResCategories item)
        {
            return Startup.fsql.Insert<ResCategories>().AppendData(item).ExecuteAffrows();
        }
        public long EditCategories(ResCategories item)
        {
            // SetSource matches the row by the item's primary key and writes all of its mapped
            // columns.
            return Startup.fsql.Update<ResCategories>().SetSource(item).ExecuteAffrows();
        }
        #endregion 分类

        public async Task InitCloudPrintService()
        {
            // The half-second wait comes before the settings are read.
            await Task.Delay(500);
            if (GetConfig(EnumsRes.ConfigKey.CloudPrintToken).IsNullOrWhiteSpace() == false) {
                // The relay URL is stored on the static DefaultRelayUrl before the service is
                // constructed. If the token is blank, neither is touched, and CloudPrint keeps
                // whatever value it already had.
                CloudPrintService.DefaultRelayUrl = GetConfig(EnumsRes.ConfigKey.CloudPrintRelayUrl);
                CloudPrint = new CloudPrintService(null);
            }

        }
        #region 系统配置
        /// <summary>
        /// _cfgs and lasttime are static, so the cache and its age are shared by all instances.
        /// </summary>
        private static JObject _cfgs;
        public JObject cfgs
        {
            get
            {
                // Returns the cached object without checking its age. Only a call to loadCfg
                // refreshes an old cache, so reads through cfgs can see values up to that point in
                // time.
                return _cfgs ?? loadCfg();
            }
        }
        private static DateTime? lasttime;
        public JObject loadCfg(bool reload = false)
        {
            if (reload)
            {
                lasttime = null;
                _cfgs = null;
            }
            // On the very first call this stamps the current time. Refresh then depends only on
            // _cfgs still being null.
            lasttime ??= DateTime.Now;
            // Worked example: a load at 10:00:00 serves calls at 10:00:45 from the cache, and a
            // call at 10:01:05 reloads and restamps. Passing reload = true clears both fields,
            // which forces a read right away.
            if (_cfgs == null || DateTime.Now > lasttime.Value.AddMinutes(1f))
            {
                Debug.WriteLine("读取设置");
                _cfgs = LoadCfgs2Json();
                lasttime = DateTime.Now;
            }
            else
            {
                Debug.WriteLine("读取设置缓存");
            }
            return _cfgs;
        }
        public static bool IsNumeric(object anyObject)
        {
            try
            {
                // A DBNull value from a database read counts as not numeric, the same as null.
                if (anyObject == null || anyObject is System.DBNull) { return false; }

                string anyNumber = anyObject.ToString();
                if (anyNumber.Length > 0)
                {
                    double dummy = 0;

                    // Parsing with fixed en-US number rules makes '.' the decimal point and ','
                    // the group separator on any machine. With NumberStyles.Any, "1,234.5" passes
                    // while "true" and "" do not.
                    var culture = new System.Globalization.CultureInfo("en-US", true);
                    return double.TryParse(
                        anyNumber,
                        System.Globalization.NumberStyles.Any,
                        culture.NumberFormat,
                        out dummy);
                }
                else { return false; }
            }
            catch (Exception)
            {
                return false;
            }
        }
        public bool GetConfigBool(EnumsRes.ConfigKey key)
        {
            return GetConfigBool(key.ToString());
        }
        /// <summary>
        /// 返回bool 布尔值
        /// </summary>
        /// <param name="keyname"></param>
        /// <returns></returns>
        public bool GetConfigBool(string keyname)
        {
            // Cached values come from the kevalue text column, so this is usually a string token.
            JToken value = GetConfigBase(keyname);
            if (value != null)
            {
                try
                {
                    // Text such as "True" or "false" converts here. Text "1" or "0" fails the
                    // conversion and goes to the catch.
                    return value.ToObject<bool>();
                }
                catch
                {
                    // Only "1" becomes true; any other text that cannot convert becomes false. The
                    // result is written back as "True" or "False", so the next read converts
                    // directly. For example, a stored "1" returns true and becomes "True".
                    var boolValue = value.ToObject<string>() == "1";
                    SetConfig(keyname, boolValue.ToString());
                    var jobj = new JObject();
                    jobj.Add(new JProperty(keyname, boolValue.ToString()));
                    // Updates the cached copy so that later reads see the rewritten value without
                    // a reload.
                    _cfgs.Merge(jobj);
                    return boolValue;
                }
            }
            else return false;
        }
        public int GetConfigInt(EnumsRes.ConfigKey key, int defaultValue = 0)
        {
            // Passes the enum along so that a rewrite can use the enum overload of AddInt.
            return GetConfigInt(key.ToString(), defaultValue, key);
        }
        public int GetConfigInt(string keyname, int defaultValue = 0, EnumsRes.ConfigKey? key = null)
        {
            JToken value = GetConfigBase(keyname);
            if (value != null)
            {
                // A value that passes IsNumeric but is not a whole number, such as "1.5", fails
                // the int conversion and takes the same rewrite path as non-numeric text.
                if (IsNumeric(value))
                {
                    try
                    {
                        return value.ToObject<int>();
                    }
                    catch
                    {
                        return ConfigStringToInt(keyname, defaultValue, key, value);
                    }
                }
                else
                {
                    return ConfigStringToInt(keyname, defaultValue, key, value);
                }
            }
            else return defaultValue;
        }
        /// <summary>
        /// 初始化时使用更新KeyType
        /// </summary>
        /// <param name="key"></param>
        public void UpdateConfigInt(EnumsRes.ConfigKey key)
        {
            // Only marks the row's KeyType in the table. The cached JObject is not changed.
            SQL_quiry1($"update configWeb set KeyType=1 where keyname= '{key}';");
        }
        private int ConfigStringToInt(string keyname, int defaultValue, EnumsRes.ConfigKey? key, JToken value)
        {
            int rst;
            // Only the exact lowercase text "false" maps to 0. Any other value, "False" included,
            // is replaced by defaultValue; for example, "abc" with default 5 becomes 5.
            if (value.ToString() == "false")
            {
                rst = 0;
            }
            else
            {
                rst = defaultValue;
            }
            // All rows with this keyname are removed before the new one is added, so the key is
            // written back fresh rather than added next to the old value.
            DelSetting(keyname);
            if (key == null)
                AddInt(keyname, rst, keyname);
            else
                AddInt(key.Value, rst, null);
            var jobj = new JObject();
            jobj.Add(new JProperty(keyname, rst.ToString()));
            // Merging puts the new value into the cache, so the next GetConfigInt reads it without
            // reloading.
            _cfgs.Merge(jobj);
            return rst;
        }
        public void DelSetting(string keyname)
        {
            // Deletes every row with that keyname and leaves the cache untouched, so cfgs still
            // holds the old value until a reload.
            Startup.fsql.Delete<configWeb>().Where(a => a.keyname == keyname).ExecuteAffrows();
        }
        public string GetConfig(EnumsRes.ConfigKey key)
        {
            return GetConfig(key.ToString());
        }
        public JToken GetConfigBase(string keyname)
        {
            // Replace strips "T_" anywhere in the name, not just at the start. "T_Printer" becomes
            // "Printer", and "A_T_B" becomes "A_B".
            keyname = keyname.Replace("T_", "");
            // Reads through cfgs, which never refreshes an old cache by itself.
            if (cfgs.ContainsKey(keyname))
            {
                return cfgs.GetValue(keyname);
            }
            else
                return null;
        }
        public string GetConfig(string item)
        {
            // A missing key gives "", not null.
            return GetConfigBase(item)?.ToObject<string>() ?? "";
        }
        public List<configWeb> LoadConfigs(string search = null)
        {
            // Rows with an empty Descr and the two named keys are always left out. A search
            // matches Descr, value or keyname and sorts by Descr; without a search, rows come in
            // ID order.
            return Startup.fsql.Select<configWeb>().Where(a => a.Descr != ""
            && a.keyname != "km800"
            && a.keyname != "ExpiredDate")
                .WhereIf(!search.IsNullOrWhiteSpace() && search.Length > 0, a => a.Descr.Contains(search) || a.kevalue.Contains(search) || a.keyname.Contains(search))
                .OrderByIf(!search.IsNullOrWhiteSpace(), a => a.Descr)
                .OrderByIf(search.IsNullOrWhiteSpace(), a => a.ID)
                .ToList();
        }
        public List<configWebLite> LoadConfigsLite()
        {
            return Startup.fsql.Select<configWebLite>()
                .ToList();
        }
        public JObject LoadCfgs2Json()
        {
            var cfgs = LoadConfigsLite();
            JObject jobj = new JObject();
            foreach (var item in cfgs)
            {
                // JObject.Add throws when the name is already present, so two rows with the same
                // keyname make the whole load fail.
                jobj.Add(new JProperty(item.keyname, item.kevalue));
            }
            return jobj;
        }
        public long DeleteConfig(int ID)
        {
            return Startup.fsql.Delete<configWeb>().Where(a => a.ID == ID).ExecuteAffrows();
        }
        public long AddConfig(configWeb item)
        {
            return Startup.fsql.Insert<configWeb>().AppendData(item).ExecuteAffrows();
        }
        public long EditConfig(configWeb item)
        {
            return Startup.fsql.Update<configWeb>().SetSource(item).ExecuteAffrows();
        }
        public long UpdateConfig(configWeb item)
        {
            // Only kevalue is written, and the row is matched by the item's primary key.
            return Startup.fsql.Update<configWeb>().SetSource(item).UpdateColumns(a => a.kevalue).ExecuteAffrows();
        }
        public long UpdateConfig(string keyname, string kevalue)
        {
            // Changes every row with this keyname and returns how many there were. A missing key
            // is not created, and the cache is not updated.
            return Startup.fsql.Update<configWeb>().Set(a => a.kevalue, kevalue).Where(a => a.keyname == keyname).ExecuteAffrows();
        }
        public string GetConfigFromkeyname(string keyname)
        {

            // Reads the database directly instead of the cache. Unlike GetConfig, it returns null
            // rather than "" when the key is absent.
            var data = Startup.fsql.Select<configWebLite>().Where(a => a.keyname == keyname).Take(1).ToList(a => a.kevalue);

            return data.Any() ? data.First() : null;
        }
        public int SetConfig(string keyname, string kevalue)
        {
            // Same as UpdateConfig(string, string) but mapped through configWebLite. Returns 0
            // when no row has the key.
            return Startup.fsql.Update<configWebLite>().Set(a => a.kevalue, kevalue).Where(a => a.keyname == keyname).ExecuteAffrows();
        }
        public int SetConfig(EnumsRes.ConfigKey key, string kevalue)
        {
            return SetConfig(key.ToString(), kevalue);
        }
        public string 添加默认值(string tablename, string columnsName, string defaultValue)
        {
            return TableColumnSetDefaultValue(tablename, columnsName, defaultValue);
        }
        public string TableColumnSetDefaultValue(string tablename, string columnsName, string defaultValue)
        {
            // Only builds the SQL text; the caller runs it. The ALTER runs only when the column
            // has no default constraint yet, found through syscolumns.cdefault. Brackets are
            // trimmed for the name lookup but kept in the ALTER. The value is always quoted, so
            // "0" becomes DEFAULT (('0')).
            return @$"IF NOT EXISTS (SELECT name FROM sysobjects WHERE id = ( SELECT syscolumns.cdefault FROM sysobjects 
                    INNER JOIN syscolumns ON sysobjects.Id = syscolumns.Id
                        WHERE sysobjects.name = N'{tablename.TrimStart('[').TrimEnd(']')}' AND syscolumns.name = N'{columnsName}' ) )
                     ALTER TABLE {tablename}  ADD  DEFAULT (('{defaultValue}')) FOR[{columnsName}];";
        }
        //只能添加一次问题不大
        //不存在就添加字段
        public string TableAddColumn(string tablename, string columnsName, string datatype, string defaultValue = "")
        {
            // The ALTER runs only when the column is absent. defaultValue is inserted without
            // quotes, so "0" gives DEFAULT 0, and a text default has to carry its own quotes. An
            // empty value adds no DEFAULT clause.
            return @$"IF NOT EXISTS (SELECT syscolumns.name FROM sysobjects 
                    INNER JOIN syscolumns ON sysobjects.Id = syscolumns.Id
                        WHERE sysobjects.name = N'{tablename.TrimStart('[').TrimEnd(']')}' AND syscolumns.name = N'{columnsName}' )
                     ALTER TABLE {tablename}  ADD {columnsName} {datatype} {(string.IsNullOrEmpty(defaultValue) ? "" : "DEFAULT " + defaultValue)};";
        }
        #endregion 系统配置
        #region 授权
        public static string PP2012
        {
            get
            {
                // The resource is decrypted again on every read; the result is not cached.
                return DecryptByAES(DORVOLIO.Models.Restaurant.Resources.PP2012);
            }
        }
        public static string PP2011
        {
            get
            {
                return DecryptByAES(DORVOLIO.Models.Restaurant.Resources.PP2011);
            }
        }
        public static string PP2000
        {
            get
            {
                return DecryptByAES(DORVOLIO.Models.Restaurant.Resources.PP2000);
            }
        }

        /// <summary>
        /// Null or whitespace input is returned unchanged. Other input must be valid Base64, or
        /// Convert throws. Key and IV are the UTF-8 bytes of Decrypt_Key and Decrypt_AES_IV. AES
        /// needs a 16, 24 or 32-byte key and a 16-byte IV, or the setters throw. The plaintext is
        /// read back as text by StreamReader.
        /// </summary>
        public static string DecryptByAES(string input)
        {
            if (string.IsNullOrWhiteSpace(input))
            {
                return input;
            }

            // 1. 将Base64编码的字符串转换为字节数组
            byte[] inputBytes = Convert.FromBase64String(input);

            // 2. 使用CryptoStream从MemoryStream中解密数据
            using (Aes aesAlg = Aes.Create())
            {
                aesAlg.Mode = CipherMode.CBC;// Mode 属性
                aesAlg.Padding = PaddingMode.PKCS7; // Padding 属性  
                aesAlg.FeedbackSize = 128; // FeedbackSize 属性，CFB模式 
                aesAlg.Key = System.Text.Encoding.UTF8.GetBytes(Decrypt_Key);
                aesAlg.IV = System.Text.Encoding.UTF8.GetBytes(Decrypt_AES_IV);

                ICryptoTransform decryptor = aesAlg.CreateDecryptor(aesAlg.Key, aesAlg.IV);

                using (MemoryStream msDecrypt = new MemoryStream(inputBytes))
                {
                    using (CryptoStream csDecrypt = new CryptoStream(msDecrypt, decryptor, CryptoStreamMode.Read))
                    {
                        using (StreamReader srDecrypt = new StreamReader(csDecrypt))
                        {
                            return srDecrypt.ReadToEnd();
                        }
                    }
                }
            }
        }
        #endregion 授权

        #region 客户价格
        public List<CusGroupName> GetCusGroupInit()
        {
            // Leaves out groups with an empty name and the group named 隐藏.
            return Startup.fsql.Select<CusGroupName>().Where(a => a.CusGroupname != "" && a.CusGroupname != "隐藏").ToList();
        }
        public List<CustomerGroupDto> CustomerGroupRefresh(int? PageLimit = null)
        {
            // Grouping customers means only groups with at least one customer appear, one row per
            // group. With PageLimit set, rows are ordered by CusGroup and cut to that count.
            var temp = Startup.fsql.Select<ResCustomersLite>().Include(a => a.groupName).Where(a => a.groupName.CusGroupname != "" && a.groupName.CusGroupname != "隐藏")
                .GroupBy(a => new { a.CusGroup, a.groupName.CusGroupname, a.groupName.UsePrice2 })
                .OrderByIf(PageLimit != null, a => a.Key.CusGroup)
                .LimitIf(PageLimit != null, () => PageLimit.Value)
                .ToList(a => new CustomerGroupDto
                {
                    CusGroup = a.Key.CusGroup ?? 0,
                    UsePrice2 = a.Key.UsePrice2 ?? false,
                    CusGroupname = a.Key.CusGroupname
                });

            temp.ForEach(a =>
            {
                // Worked example: group 3 with UsePrice2 set and no name is shown as "2:3".
                // Without UsePrice2 and named "VIP", it stays "VIP".
                a.CusGroupname = (a.UsePrice2 ? "2:" : "") + (a.CusGroupname ?? a.CusGroup.ToString());
            });
            return temp;
        }
        public List<CusGroupName> GetCusGroup()
        {

            return Startup.fsql.Select<CusGroupName>().OrderBy(a => a.CusGroupID).ToList();
        }
        public long DeleteCusGroupName(int CusGroupID)
        {
            return Startup.fsql.Delete<CusGroupName>().Where(a => a.CusGroupID == CusGroupID).ExecuteAffrows();
        }

        public long AddCusGroupName(CusGroupName item)
        {
            return Startup.fsql.Insert<CusGroupName>().AppendData(item).ExecuteAffrows();
        }
        public long EditCusGroupName(CusGroupName item)
        {
            return Startup.fsql.Update<CusGroupName>().SetSource(item).ExecuteAffrows();
        }
        #endregion 客户价格
        #region 发票
        public async Task<bool> 处理电子发票(int OrderID)
        {
            string LocalTaxNo = "xxx";
            // Returns false without contacting the service when EInvoiceCode is missing or shorter
            // than 8 characters, or when TicketBAICode is empty.
            if (appSetting.EInvoiceCode == null || appSetting.EInvoiceCode.Length < 8)
            {
                return false;
            }
            if (string.IsNullOrEmpty(appSetting.TicketBAICode))
            {
                return false;
            }
            var res = await 导出TicketBAI(OrderID, LocalTaxNo, 0.21f);
            if (res.ErrorCode == 0)
            {
                var qrcode = res.factura.qr;
                var title = res.factura.serie + res.factura.numero;
            }
            else
            {
            }

            return true;
        }

        private string urlTicketBAI
        {
            get
            {
                // A blank TicketBAI_API setting falls back to a built-in default endpoint.
                return string.IsNullOrWhiteSpace(appSetting.TicketBAI_API) ? "https://api.tbai.eu:5244" : appSetting.TicketBAI_API;
            }
        }

        public async Task<string> FacturaAlta(string data)
        {
            // These five wrappers post the given body unchanged to a path under urlTicketBAI and
            // return the response text. They differ only in path, except that VerificationNIF
            // sends text/plain instead of JSON.
            return await _restService.fetch(urlTicketBAI + "/factura/alta", data, "POST", "application/json", "access-token", "", "Bearer", "", true, true);
        }

        public async Task<string> FacturaAnulacion(string data)
        {
            return await _restService.fetch(urlTicketBAI + "/factura/anulacion", data, "POST", "application/json", "access-token", "", "Bearer", "", true, true);
        }

        public async Task<string> Verification(string data)
        {
            return await _restService.fetch(urlTicketBAI + "/verificacion_presencial", data, "POST", "application/json", "access-token", "", "Bearer", "", true, true);
        }

        public async Task<string> VerificarFactura(string data)
        {
            return await _restService.fetch(urlTicketBAI + "/factura/datos", data, "POST", "application/json", "access-token", "", "Bearer", "", true, true);
        }

        public async Task<string> VerificationNIF(string data)
        {
            return await _restService.fetch(urlTicketBAI + "/comprobar_nif", data, "POST", "text/plain", "access-token", "", "Bearer", "", true, true);
        }

        public E_Invoice 查询TicketBAI_不含退单(int OrderID)
        {
            // Returns the newest row (highest ID) whose CustomerName is not "Retorno". FreeSql's
            // First gives null when there is none.
            return Startup.fsql.Select<E_Invoice>().Where(a => a.OrderID == OrderID && a.CustomerName != "Retorno")
                .OrderByDescending(a => a.ID).First();
        }
        public List<E_Invoice> 查询TicketBAI(int OrderID)
        {
            // Returns every row for the order, return rows included, oldest first.
            return Startup.fsql.Select<E_Invoice>().Where(a => a.OrderID == OrderID)
                .OrderBy(a => a.ID).ToList();
        }
        public string 查询电子发票EInvoiceUUID(int OrderID)
        {
            // Enumerable.First throws when no order has this ID. When the order exists with no
            // UUID, the result is null.
            return Startup.fsql.Select<ResOrders>().Where(a => a.OrderID == OrderID).ToList(a => a.EInvoiceUUID).First();
        }

        #endregion 发票
    }
}
