/*
 * Pairs a code with its text and compares such pairs by code alone, so they can key hash sets,
 * dictionaries or Distinct.
 */
using System;
using System.Collections.Generic;

namespace TorroTec
{
    public struct CodeText
    {
        public string Code;
        public string Text;
        private string _internalTextDisplay;

        public CodeText(string code_, string text_)
        {
            _internalTextDisplay = null;
            Code = code_;
            Text = text_;
        }

        /// <summary>
        /// Returns internal text display string if is set. Otherwise returns text.
        /// </summary>
        public string TextDisplay
        {
            // An override that is null or empty falls back to Text.
            readonly get => string.IsNullOrEmpty(_internalTextDisplay) ? Text : _internalTextDisplay;
            set => _internalTextDisplay = value;
        }
    }

    public class CodeTextEqualityComparer : IEqualityComparer<CodeText>
    {
        public bool Equals(CodeText x, CodeText y)
        {
            // Case-insensitive under the invariant culture, with null codes read as empty: ("ab",
            // "x") equals ("AB", "y"), and a null code equals "".
            return DatabaseHelper.NullSafeString(x.Code).Equals(DatabaseHelper.NullSafeString(y.Code), StringComparison.InvariantCultureIgnoreCase);
        }

        public int GetHashCode(CodeText obj)
        {
            return StringComparer.InvariantCultureIgnoreCase.GetHashCode(DatabaseHelper.NullSafeString(obj.Code));
        }
    }
}
