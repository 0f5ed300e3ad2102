/*
 * Matches file names against Windows-style wildcard patterns by turning each pattern into a
 * case-insensitive regular expression. FileNameMatchesFilter wraps the name in a one-element
 * array, and FindFilesEmulator filters it with the regex from the nested converter; a nonempty
 * result means a match.
 */
using System;
using System.Text.RegularExpressions;
using System.Linq;

namespace DirectoryWatcher {
    public class Filter {
        public static bool FileNameMatchesFilter(string fileName, string pattern) {
            if (FindFilesEmulator(pattern, new string[] { fileName }).Count() > 0) { return true; }

            return false;
        }

        public static string[] FindFilesEmulator(string pattern, string[] names) {
            Regex regEx = FindFilesPatternToRegex.Convert(pattern);
            return (from s in names where regEx.IsMatch(s) select s).ToArray();
        }

        internal sealed class FindFilesPatternToRegex {
            private static Regex HasQuestionMarkRegEx = new Regex("\\?", RegexOptions.Compiled);
            private static Regex IlegalCharactersRegex = new Regex("[\\/:<>|\"]", RegexOptions.Compiled);
            private static Regex CatchExtentionRegex = new Regex("^\\s*.+\\.([^\\.]+)\\s*$", RegexOptions.Compiled);
            private static string NonDotCharacters = "[^.]*";

            private FindFilesPatternToRegex() {
            }

            /// <summary>
            /// Null, blank or illegal-character patterns throw. '*' becomes ".*", '?' becomes "."
            /// and everything else matches literally, anchored at both ends. A three-character
            /// extension without '?' also matches longer ones: "*.htm" becomes "^.*\.htm[^.]*$",
            /// matching "index.html" but not "a.htm.bak". "*.jpeg" and "file?.txt" match exactly.
            /// </summary>
            public static Regex Convert(string pattern) {
                if (pattern == null) {
                    throw new ArgumentNullException();
                }
                pattern = pattern.Trim();
                if (pattern.Length == 0) {
                    throw new ArgumentException("Pattern is empty.");
                }
                if (IlegalCharactersRegex.IsMatch(pattern)) {
                    throw new ArgumentException("Patterns contains ilegal characters.");
                }
                // At least one character must precede the last dot, so ".txt" alone counts as
                // having no extension.
                bool hasExtension = CatchExtentionRegex.IsMatch(pattern);
                bool matchExact = false;
                if (HasQuestionMarkRegEx.IsMatch(pattern)) {
                    matchExact = true;
                }
                else if (hasExtension) {
                    matchExact = CatchExtentionRegex.Match(pattern).Groups[1].Length != 3;
                }
                string regexString = Regex.Escape(pattern);
                regexString = "^" + Regex.Replace(regexString, "\\\\\\*", ".*");
                regexString = Regex.Replace(regexString, "\\\\\\?", ".");
                if (!matchExact && hasExtension) {
                    regexString += NonDotCharacters;
                }
                regexString += "$";
                return new Regex(regexString, RegexOptions.IgnoreCase | RegexOptions.Compiled);
            }
        }
    }
}
