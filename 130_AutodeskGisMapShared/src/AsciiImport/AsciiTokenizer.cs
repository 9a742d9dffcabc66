/*
 * Splits one line of ASCII coordinate text into field strings with a table-driven state machine
 * that reads each character once. Tokenize classifies each character with GetLexeme, looks up the
 * next state in mTransitions through NextState, and then acts on the state it entered: it appends
 * to the current token, holds whitespace aside, or emits a field. Read position, delimiters and
 * the open quote are instance fields, so one instance runs one Tokenize at a time.
 */
using System;
using System.Collections;
using System.Linq;
using System.Text;

namespace Autodesk.Gis.Map.Shared.AsciiImport
{
    /// <summary>
    /// A tokenizer for an ASCII coordinate string.
    /// It uses a finite-state automata for efficient single-pass processing.
    /// </summary>
    public class AsciiTokenizer
    {
        /// <summary>
        /// A comment line begins with one of these characters.
        /// </summary>
        public char[] CommentChars
        {
            get { return mCommentChars; }
            set { mCommentChars = value; }
        }

        public AsciiTokenizer(string coordString)
        {
            mCoordString = coordString;
        }

        /// <summary>
        /// ReadNextChar returns this past the end of the string, so a NUL character inside the
        /// input also ends tokenization.
        /// </summary>
        private const char mEndChar = (char)0;

        private char[] mCommentChars = { '#' };
        /// <summary>
        /// Any of these opens a quoted section, only the same character closes it, and the quote
        /// characters themselves are left out of the field.
        /// </summary>
        private char[] mQuoteChars = { '"', '\'', '`' };

        /// <summary>
        /// Leading and trailing whitespace of a field is dropped, inner whitespace is kept, and
        /// adjacent delimiters give empty fields: with {','}, " 1 ,a b,,2," yields "1", "a b", "",
        /// "2" and "". Empty input gives an empty array.
        /// </summary>
        public string[] Tokenize(char[] delimiters)
        {
            mPos = 0;
            mDelimiters = delimiters;
            int state = STATE_START;
            ArrayList fields = new ArrayList();
            string token = "";
            // Whitespace after token text waits here and joins the token only if more text or a
            // quote follows, so trailing whitespace is dropped.
            string padToken = null;
            while (state != STATE_END)
            {
                char ch = ReadNextChar();
                int lexeme = GetLexeme(ch);
                state = NextState(state, lexeme);
                switch (state)
                {
                    case STATE_TOKEN:
                        token = AppendToken(token, ch);
                        break;
                    case STATE_TOKEN_END:
                    case STATE_TOKEN_DELIM_END:
                    case STATE_LAST_TOKEN_END:
                        // A field is emitted on each entry to one of these states, even when token
                        // is empty, which is how empty fields arise.
                        fields.Add(token);
                        token = "";
                        padToken = null;
                        break;
                    case STATE_QUOTE:
                        // Whitespace held before a quote inside a field is kept, so a "b" yields
                        // "a b"; the opening character saved below makes GetLexeme treat only it
                        // as the closing quote.
                        if (padToken != null)
                        {
                            token = AppendToken(token, padToken);
                        }
                        padToken = null;
                        mCloseQuote = ch;
                        break;
                    // Inside quotes every lexeme except end of input and the closing quote lands
                    // here, so delimiters, comment characters and whitespace are kept as text.
                    case STATE_IN_QUOTE:
                        token = AppendToken(token, ch);
                        break;
                    case STATE_END_QUOTE:
                        mCloseQuote = mEndChar;
                        break;
                    case STATE_MISSING_END_QUOTE:
                        ErrorMissingQuote(fields.Count + 1);
                        fields = null;
                        break;
                    case STATE_TOKEN_SPACE:
                        padToken = AppendToken(padToken, ch);
                        break;
                    case STATE_TOKEN_SPACE_ACCEPT:
                        token = AppendToken(token, padToken);
                        token = AppendToken(token, ch);
                        padToken = null;
                        break;
                    case STATE_START:
                    case STATE_END:
                    case STATE_TOKEN_START:
                    default:
                        break;
                }
            }
            return (string[])fields.ToArray(Type.GetType("System.String"));
        }

        private char ReadNextChar()
        {
            if (mPos >= mCoordString.Length)
                return mEndChar;
            return mCoordString[mPos++];
        }

        private int GetLexeme(char ch)
        {
            if (ch == mEndChar)
                return LEXEME_END;
            // Comment characters are checked first, so one listed as a delimiter still acts as a
            // comment; outside quotes it ends the line and keeps any token already read.
            if (mCommentChars.Contains(ch))
            {
                return LEXEME_COMMENT;
            }
            if (mDelimiters.Contains(ch) && char.IsWhiteSpace(ch))
                return LEXEME_SPACEDELIM;
            // When space is a delimiter, every whitespace character counts as one, so with {' '} a
            // tab also separates fields.
            if (mDelimiters.Contains(' ') && char.IsWhiteSpace(ch))
                return LEXEME_SPACEDELIM;
            if (mDelimiters.Contains(ch))
            {
                return LEXEME_DELIM;
            }
            if (char.IsWhiteSpace(ch))
            {
                return LEXEME_SPACE;
            }
            // Quote characters are tested last, so a quote character listed as a delimiter acts
            // only as a delimiter.
            if (mCloseQuote != mEndChar && ch == mCloseQuote)
            {
                return LEXEME_QUOTE;
            }
            if (mCloseQuote == mEndChar && mQuoteChars.Contains(ch))
            {
                return LEXEME_QUOTE;
            }
            return LEXEME_NORMAL;
        }

        /// <summary>
        /// Each TRANS_ row is indexed by lexeme number (NORMAL, END, COMMENT, DELIM, SPACE,
        /// SPACEDELIM, QUOTE) and gives the next state, so every row needs seven entries in that
        /// order.
        /// </summary>
        private static int[] TRANS_START = { STATE_TOKEN, STATE_END, STATE_END, STATE_TOKEN_DELIM_END, STATE_START, STATE_START, STATE_QUOTE };
        private static int[] TRANS_END = { STATE_END, STATE_END, STATE_END, STATE_END, STATE_END, STATE_END, STATE_END, };
        private static int[] TRANS_TOKEN_START = { STATE_TOKEN, STATE_TOKEN_END, STATE_LAST_TOKEN_END, STATE_TOKEN_DELIM_END, STATE_TOKEN_START, STATE_TOKEN_START, STATE_QUOTE, };
        /// <summary>
        /// Inside a token a quote character is plain text, so 5'30 stays one field.
        /// </summary>
        private static int[] TRANS_TOKEN = { STATE_TOKEN, STATE_TOKEN_END, STATE_LAST_TOKEN_END, STATE_TOKEN_DELIM_END, STATE_TOKEN_SPACE, STATE_TOKEN_END, STATE_TOKEN, };
        /// <summary>
        /// A non-space delimiter right after a whitespace delimiter goes to TOKEN_START without
        /// emitting, so "1 ,2" with {' ', ','} yields only "1" and "2".
        /// </summary>
        private static int[] TRANS_TOKEN_END = { STATE_TOKEN, STATE_END, STATE_END, STATE_TOKEN_START, STATE_START, STATE_START, STATE_QUOTE, };
        /// <summary>
        /// After a delimiter, end of input or a comment leads to LAST_TOKEN_END, which emits a
        /// trailing empty field.
        /// </summary>
        private static int[] TRANS_TOKEN_DELIM_END = { STATE_TOKEN, STATE_LAST_TOKEN_END, STATE_LAST_TOKEN_END, STATE_TOKEN_DELIM_END, STATE_TOKEN_START, STATE_TOKEN_START, STATE_QUOTE, };
        private static int[] TRANS_LAST_TOKEN_END = { STATE_END, STATE_END, STATE_END, STATE_END, STATE_END, STATE_END, STATE_END, };
        private static int[] TRANS_QUOTE = { STATE_IN_QUOTE, STATE_MISSING_END_QUOTE, STATE_IN_QUOTE, STATE_IN_QUOTE, STATE_IN_QUOTE, STATE_IN_QUOTE, STATE_END_QUOTE, };
        private static int[] TRANS_IN_QUOTE = { STATE_IN_QUOTE, STATE_MISSING_END_QUOTE, STATE_IN_QUOTE, STATE_IN_QUOTE, STATE_IN_QUOTE, STATE_IN_QUOTE, STATE_END_QUOTE, };
        /// <summary>
        /// After a closing quote, more text or another quoted part continues the same field, so
        /// "ab"'cd' yields abcd.
        /// </summary>
        private static int[] TRANS_END_QUOTE = { STATE_TOKEN, STATE_TOKEN_END, STATE_LAST_TOKEN_END, STATE_TOKEN_DELIM_END, STATE_TOKEN_SPACE, STATE_TOKEN_END, STATE_QUOTE, };
        private static int[] TRANS_MISSING_END_QUOTE = { STATE_END, STATE_END, STATE_END, STATE_END, STATE_END, STATE_END, STATE_END, };
        private static int[] TRANS_TOKEN_SPACE = { STATE_TOKEN_SPACE_ACCEPT, STATE_TOKEN_END, STATE_LAST_TOKEN_END, STATE_TOKEN_DELIM_END, STATE_TOKEN_SPACE, STATE_TOKEN_END, STATE_QUOTE, };
        private static int[] TRANS_TOKEN_SPACE_ACCEPT = { STATE_TOKEN, STATE_TOKEN_END, STATE_LAST_TOKEN_END, STATE_TOKEN_DELIM_END, STATE_TOKEN_SPACE, STATE_TOKEN_END, STATE_QUOTE, };
        /// <summary>
        /// Rows are listed in state-number order because NextState indexes this array by state.
        /// </summary>
        private int[][] mTransitions = {
                                           TRANS_START,
                                           TRANS_END,
                                           TRANS_TOKEN_START,
                                           TRANS_TOKEN,
                                           TRANS_TOKEN_END,
                                           TRANS_TOKEN_DELIM_END,
                                           TRANS_LAST_TOKEN_END,
                                           TRANS_QUOTE,
                                           TRANS_IN_QUOTE,
                                           TRANS_END_QUOTE,
                                           TRANS_MISSING_END_QUOTE,
                                           TRANS_TOKEN_SPACE,
                                           TRANS_TOKEN_SPACE_ACCEPT
                                       };

        private int mPos;

        // states

        private const int STATE_START = 0;
        private const int STATE_END = 1;
        private const int STATE_TOKEN_START = 2;
        private const int STATE_TOKEN = 3;
        private const int STATE_TOKEN_END = 4;
        private const int STATE_TOKEN_DELIM_END = 5;
        private const int STATE_LAST_TOKEN_END = 6;
        private const int STATE_QUOTE = 7;
        private const int STATE_IN_QUOTE = 8;
        private const int STATE_END_QUOTE = 9;
        private const int STATE_MISSING_END_QUOTE = 10;
        private const int STATE_TOKEN_SPACE = 11;
        private const int STATE_TOKEN_SPACE_ACCEPT = 12;

        // lexemes

        private const int LEXEME_NORMAL = 0;
        private const int LEXEME_END = 1;
        private const int LEXEME_COMMENT = 2;
        private const int LEXEME_DELIM = 3;
        private const int LEXEME_SPACE = 4;
        private const int LEXEME_SPACEDELIM = 5;
        private const int LEXEME_QUOTE = 6;

        private string mCoordString;
        private char[] mDelimiters;
        /// <summary>
        /// Holds the open quote's character, or mEndChar when no quote is open; its default value
        /// already equals mEndChar.
        /// </summary>
        private char mCloseQuote;

        // helpers

        private string AppendToken(string token, char ch)
        {
            if (token == null)
            {
                return ch.ToString();
            }
            else
            {
                return token + ch;
            }
        }

        private string AppendToken(string token, string str)
        {
            if (token == null)
            {
                return str;
            }
            else
            {
                return token + str;
            }
        }

        private int NextState(int state, int lexeme)
        {
            return mTransitions[state][lexeme];
        }

        private void ErrorMissingQuote(int field)
        {
            // mCloseQuote still holds the opening character here, so the message names the quote
            // that was left open.
            string msg = string.Format(LocalizedStrings.GetString("MissingEndQuote"), mCloseQuote);

            throw new AsciiParseException(null, 0, field, msg);
        }
    }
}
