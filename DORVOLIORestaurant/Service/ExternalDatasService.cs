/*
 * Reads product rows from a MySQL database and turns them into import records. BohaoProdtctRes
 * builds its own FreeSql instance for the given connection string and disposes it on return. It
 * runs the query and then re-decodes two text fields of each record with Latin1ToGB2312.
 */
using DORVOLIO.Models;
using DORVOLIO.Models.Restaurant;
using BohaoRes;
using FreeSql;
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Linq;
using System.Text;

namespace DORVOLIO.Restaurant.Service
{
    public class ExternalDatasService
    {
 
        public IEnumerable<ProductsImportRes> BohaoProdtctRes(string constr, string IncludeByPropertyName = null)
        {
            using IFreeSql fmysql = new FreeSqlBuilder().UseConnectionString(DataType.MySql, constr)
                .UseMonitorCommand(cmd => Console.WriteLine("\r\n SQL==> \r\n" + cmd.CommandText))
                .UseNoneCommandParameter(true).Build();
            // Sets the session character set on this instance before the select runs.
            fmysql.Ado.ExecuteNonQuery("set names utf8");

            // The extra include is added only when a property name is passed. Results are sorted
            // by Spanish category name, and every record gets a Tax of 0.10.
            var products = fmysql.Select<ProductsBohaoRes>()
                .IncludeByPropertyNameIf(IncludeByPropertyName != null, IncludeByPropertyName)
                .OrderBy(a => a.Categories.NombreES)
                .ToList(a => new ProductsImportRes { CategoryName = a.Categories.NombreES, Tax = 0.10f }); //编码时候最好选择 gb2312
            // Each record is changed in place, so the returned list holds the re-decoded text.
            products.ForEach(a =>
            {
                // Null or whitespace-only values come back as "" and never as null.
                a.ProductName2 = a.ProductName2.Latin1ToGB2312();
                a.CategoryName = a.CategoryName.Latin1ToGB2312();
            });
            return products;
        }

    }

    public static class StringExtensions
    {
        public static string Latin1ToGB2312(this string latin1String)
        {
            // 检查字符串是否为空或仅包含空白字符，如果是则返回空字符串
            if (string.IsNullOrWhiteSpace(latin1String))
            {
                // An empty string is returned here instead of the input, so inputs of only spaces
                // also become "".
                return "";
            }

            Encoding gb2312 = Encoding.GetEncoding("gb2312");
            // ISO-8859-1 turns each character from U+0000 to U+00FF into one byte of the same
            // value. Decoding those bytes as GB2312 can join two characters into one: a
            // two-character input whose bytes form one double-byte GB2312 code returns one
            // character.
            byte[] latin1Bytes = Encoding.GetEncoding("iso-8859-1").GetBytes(latin1String);
            return gb2312.GetString(latin1Bytes);
        }
    }

}
