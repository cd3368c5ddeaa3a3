// Part of the SAS server stand-in (namespace SAS): a picture format as a PROC FORMAT PICTURE
// statement defines it, and the plain picture rules that write a value through it.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace SAS
{
    internal class PictureFormat
    {
        private class Range
        {
            public bool Other, Missing, ExcludeStart, ExcludeEnd, NoEdit;
            public double Start = double.NegativeInfinity, End = double.PositiveInfinity;
            public string Mask, Prefix = "", DataType;
            public char? Fill;
            public double? Multiplier;

            public bool Holds(double value)
            {
                return !Other && !Missing && (value > Start || value == Start && !ExcludeStart) && (value < End || value == End && !ExcludeEnd);
            }
        }

        private const string Quoted = @"'(?:[^']|'')*'";
        private const string Bound = @"LOW|HIGH|'[^']*'(?:dt|d|t)|[-+]?\d+(?:\.\d*)?(?:E[-+]?\d+)?";
        /// <summary>
        /// The options in parentheses after the format name are matched and then dropped. With
        /// SAS's ROUND option there, SAS rounds the scaled value, but this stub always truncates
        /// it.
        /// </summary>
        private static readonly Regex Statement = new Regex(@"\bPICTURE\s+(?<name>\w+)(?:\s*\([^)]*\))?(?<body>(?:[^;']|" + Quoted + ")*);",
            RegexOptions.IgnoreCase);
        /// <summary>
        /// An entry must be OTHER, the missing value or a start-end range. A single value (5 =
        /// '...') or a comma list of values, which PROC FORMAT accepts, matches nothing here and so
        /// is not part of the format.
        /// </summary>
        private static readonly Regex Entry = new Regex(@"(?:(?<other>OTHER)|(?<missing>\.)|(?<start>" + Bound + @")(?<xs><)?\s*-\s*(?<xe><)?(?<end>" + Bound +
            @"))\s*=\s*(?<label>" + Quoted + @")(?:\s*\((?<options>(?:[^)']|" + Quoted + @")*)\))?", RegexOptions.IgnoreCase);
        private static readonly Regex Option = new Regex(@"(?<key>\w+)(?:\s*=\s*(?<value>" + Quoted + @"|[^\s)]+))?");
        private static readonly Regex Directive = new Regex(@"%(?<pad>0?)(?<code>[aAbBdjmwUyYHIMSp%])");
        private static readonly DateTime Epoch = new DateTime(1960, 1, 1);

        private readonly List<Range> ranges = new List<Range>();

        /// <summary>Each PICTURE statement of a PROC FORMAT program, by its name.</summary>
        public static IEnumerable<KeyValuePair<string, PictureFormat>> Parse(string code)
        {
            foreach (Match statement in Statement.Matches(code))
            {
                PictureFormat format = new PictureFormat();
                foreach (Match entry in Entry.Matches(statement.Groups["body"].Value))
                {
                    Range range = new Range
                    {
                        Other = entry.Groups["other"].Success,
                        Missing = entry.Groups["missing"].Success,
                        ExcludeStart = entry.Groups["xs"].Success,
                        ExcludeEnd = entry.Groups["xe"].Success,
                        Mask = Unquote(entry.Groups["label"].Value)
                    };
                    if (entry.Groups["start"].Success)
                    {
                        range.Start = ToValue(entry.Groups["start"].Value);
                        range.End = ToValue(entry.Groups["end"].Value);
                    }
                    foreach (Match option in Option.Matches(entry.Groups["options"].Value))
                    {
                        string value = option.Groups["value"].Value;
                        switch (option.Groups["key"].Value.ToUpperInvariant())
                        {
                            case "NOEDIT": range.NoEdit = true; break;
                            case "PREFIX": range.Prefix = Unquote(value); break;
                            case "FILL": range.Fill = Unquote(value)[0]; break;
                            // Only the full key MULTIPLIER is read. SAS also accepts the short
                            // form MULT=, which this switch passes over, so such a range keeps the
                            // default multiplier taken from the digit selectors after the point.
                            case "MULTIPLIER": range.Multiplier = double.Parse(value, CultureInfo.InvariantCulture); break;
                            case "DATATYPE": range.DataType = value.ToUpperInvariant(); break;
                        }
                    }
                    format.ranges.Add(range);
                }
                yield return new KeyValuePair<string, PictureFormat>(statement.Groups["name"].Value, format);
            }
        }

        private static string Unquote(string quoted)
        {
            return quoted.Substring(1, quoted.Length - 2).Replace("''", "'");
        }

        /// <summary>A range bound: LOW, HIGH, a number, or a date ('ddMONyyyy'd), time ('hh:mm:ss't) or datetime ('ddMONyyyy:hh:mm:ss'dt) constant.</summary>
        private static double ToValue(string bound)
        {
            string upper = bound.ToUpperInvariant();
            if (upper == "LOW")
                return double.NegativeInfinity;
            if (upper == "HIGH")
                return double.PositiveInfinity;
            if (!upper.StartsWith("'"))
                return double.Parse(bound, NumberStyles.Float, CultureInfo.InvariantCulture);
            string text = bound.Substring(1, bound.LastIndexOf('\'') - 1);
            if (upper.EndsWith("'DT"))
                return (DateTime.ParseExact(text, "ddMMMyyyy:HH:mm:ss", CultureInfo.InvariantCulture) - Epoch).TotalSeconds;
            if (upper.EndsWith("'D"))
                return (DateTime.ParseExact(text, "ddMMMyyyy", CultureInfo.InvariantCulture) - Epoch).TotalDays;
            return text.Split(':').Aggregate(0.0, (seconds, part) => seconds * 60 + double.Parse(part, CultureInfo.InvariantCulture));
        }

        /// <summary>The value written by the first range that holds it (OTHER when none does); printed plainly when no range applies.</summary>
        public string Format(double value, bool missing)
        {
            // When ranges overlap, the first one listed wins here. PROC FORMAT itself rejects
            // overlapping ranges unless the format is declared MULTILABEL.
            Range range = ranges.FirstOrDefault(r => missing ? r.Missing : r.Holds(value)) ?? ranges.FirstOrDefault(r => r.Other);
            if (range == null)
                return missing ? "." : value.ToString(CultureInfo.InvariantCulture);
            if (range.NoEdit)
                return range.Mask;
            if (range.DataType != null)
                return Directives(range.Mask, range.DataType == "DATE" ? Epoch.AddDays(Math.Floor(value)) : Epoch.AddSeconds(Math.Floor(value)));

            // The digits of the scaled value go into the digit selectors from the right.
            int point = range.Mask.IndexOf('.');
            double multiplier = range.Multiplier ?? Math.Pow(10, point < 0 ? 0 : range.Mask.Substring(point + 1).Count(IsSelector));
            int selectors = range.Mask.Count(IsSelector);
            string digits = Math.Truncate(Math.Round(Math.Abs(value) * multiplier, 9)).ToString("0", CultureInfo.InvariantCulture).PadLeft(selectors, '0');
            digits = digits.Substring(digits.Length - selectors);

            // A 0 selector prints nothing before the first significant digit; a nonzero selector
            // prints from its place on. Other characters are printed only once digits are.
            StringBuilder text = new StringBuilder();
            bool printing = false;
            int next = 0;
            foreach (char c in range.Mask)
            {
                if (IsSelector(c))
                {
                    char digit = digits[next++];
                    printing |= digit != '0' || c != '0';
                    if (printing)
                        text.Append(digit);
                }
                else if (printing)
                    text.Append(c);
            }
            string result = range.Prefix + text;
            return range.Fill.HasValue ? result.PadLeft(range.Mask.Length, range.Fill.Value) : result;
        }

        private static bool IsSelector(char c)
        {
            return c >= '0' && c <= '9';
        }

        /// <summary>The mask with each % directive replaced by its part of the date and time.</summary>
        private static string Directives(string mask, DateTime when)
        {
            return Directive.Replace(mask, m =>
            {
                char code = m.Groups["code"].Value[0];
                string name = code == 'a' ? "ddd" : code == 'A' ? "dddd" : code == 'b' ? "MMM" : code == 'B' ? "MMMM" : null;
                if (name != null)
                    return when.ToString(name, CultureInfo.InvariantCulture);
                if (code == 'p')
                    return when.Hour < 12 ? "AM" : "PM";
                if (code == '%')
                    return "%";
                int number;
                switch (code)
                {
                    case 'd': number = when.Day; break;
                    case 'j': number = when.DayOfYear; break;
                    case 'm': number = when.Month; break;
                    case 'w': number = (int)when.DayOfWeek + 1; break;
                    case 'U': number = (when.DayOfYear + 6 - (int)when.DayOfWeek) / 7; break;
                    case 'y': number = when.Year % 100; break;
                    case 'Y': number = when.Year; break;
                    case 'H': number = when.Hour; break;
                    case 'I': number = (when.Hour + 11) % 12 + 1; break;
                    case 'M': number = when.Minute; break;
                    default: number = when.Second; break;
                }
                int width = m.Groups["pad"].Length == 0 ? 1 : code == 'j' ? 3 : code == 'Y' ? 4 : 2;
                return number.ToString(CultureInfo.InvariantCulture).PadLeft(width, '0');
            });
        }
    }
}
