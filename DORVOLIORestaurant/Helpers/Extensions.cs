using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Threading.Tasks;
using DORVOLIO.Restaurant;

namespace DORVOLIO
{
    /// <summary>Extension methods of the back end.</summary>
    public static class DorvolioExtensions
    {
        public static bool IsNullOrWhiteSpace(this string value) => string.IsNullOrWhiteSpace(value);

        /// <summary>Any number (or numeric text in invariant form) as decimal; null is 0.</summary>
        public static decimal ToDecimal(this object value) =>
            value == null || value is DBNull ? 0m : Convert.ToDecimal(value, CultureInfo.InvariantCulture);

        /// <summary>
        /// The print type stored in [Order Details].Action, in any letter case as the database
        /// compares it; an unknown name gives 不限.
        /// </summary>
        public static EnumsRes.PrintType ToPrintTypeEnum(this string value) =>
            Enum.TryParse(value, true, out EnumsRes.PrintType t) ? t : EnumsRes.PrintType.不限;

        /// <summary>The [Description] of an enum value; throws when the value has none.</summary>
        public static string DescriptionAttr(this Enum value)
        {
            var attr = value.GetType().GetField(value.ToString())?.GetCustomAttribute<DescriptionAttribute>();
            if (attr == null) throw new ArgumentException($"{value} has no description");
            return attr.Description;
        }

        public static bool IsNum(this string value) =>
            double.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, out _);

        /// <summary>The text as a whole number, or 0 when it is not one.</summary>
        public static int ToInt(this string value) => int.TryParse(value, out int n) ? n : 0;

        public static string Green(this string text) => TextStyle.Plain.Green().Apply(text);

        public static string Orange(this string text) => TextStyle.Plain.Orange().Apply(text);

        /// <summary>The number with the given decimals, right-aligned in width characters.</summary>
        public static string Format2Num(this decimal value, int width, int decimals) =>
            value.ToString("F" + decimals).PadLeft(width);

        public static List<TResult> ToList<T, TResult>(this IEnumerable<T> source, Func<T, TResult> selector) =>
            source.Select(selector).ToList();

        /// <summary>
        /// The ID under which an invoice made at this time is registered: the series followed by
        /// the creation time to the second.
        /// </summary>
        public static string GetInvoiceID(this DateTime creationTime, string series) =>
            (series ?? "") + creationTime.ToString("yyyyMMddHHmmss");
    }

    public static class ObjectUtils
    {
        /// <summary>Appends a line, by default after a line break.</summary>
        public static void AddNewLine(ref string text, string line, bool onNewLine = true)
        {
            text = (text ?? "") + (onNewLine ? Environment.NewLine : "") + line;
        }

        public static void AddNewBlankLine(ref string text)
        {
            text = (text ?? "") + Environment.NewLine;
        }

        public static float DefaultValue(float? value, float defaultValue) => value ?? defaultValue;
    }

    public static class EntityExtension
    {
        /// <summary>Inserts the row and returns the key the database gave it.</summary>
        public static Task<long> InsertReturnSnowflakeIdAsync<T>(IFreeSql fsql, T entity) where T : class =>
            fsql.Insert<T>().AppendData(entity).ExecuteIdentityAsync();
    }

    /// <summary>A console text style made of ANSI escape codes.</summary>
    public class TextStyle
    {
        public static readonly TextStyle Plain = new TextStyle("");
        private const string Reset = "\u001b[0m";
        private readonly string codes;

        private TextStyle(string codes) { this.codes = codes; }

        public TextStyle Green() => new TextStyle(codes + "\u001b[32m");
        public TextStyle Orange() => new TextStyle(codes + "\u001b[38;5;208m");
        public TextStyle Bright() => new TextStyle(codes + "\u001b[1m");

        public string Start => codes;
        public string Apply(string text) => codes + text + Reset;
        public static string End => Reset;
    }

    /// <summary>
    /// Console output written inside the using block takes the style; Dispose resets it.
    /// </summary>
    public sealed class ColoredTextRegion : IDisposable
    {
        private ColoredTextRegion(TextStyle style) { Console.Write(style.Start); }

        public static ColoredTextRegion Create(Func<TextStyle, TextStyle> style) =>
            new ColoredTextRegion(style(TextStyle.Plain));

        public void Dispose() => Console.Write(TextStyle.End);
    }
}

namespace DORVOLIO.TicketBAI
{
    public static class TicketBAIUtils
    {
        public static string StrToBase64Utf8(string text) => Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(text));
    }
}
