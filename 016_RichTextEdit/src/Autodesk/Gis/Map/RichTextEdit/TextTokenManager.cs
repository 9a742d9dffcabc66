using System;
using System.Collections.Generic;

using Autodesk.Windows.Forms.RichTextEditor;
using Autodesk.Gis.Map.RichTextEdit.UI;

namespace Autodesk.Gis.Map.RichTextEdit
{
    /// <summary>
    /// The wrapper for the mText with fields and placeholders.
    /// Gets Tokens. A Token will be either field or literal text.
    /// </summary>
    public class TextToken : IDisposable
    {
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="strToken">token</param>
        /// <param name="strFdoColName">FDO field name</param>
        public TextToken(string strToken, string strFdoColName)
        {
            //FDO Field with \\o{} and \\c{}
            m_strToken = strToken;
            //FDO field name only with out field codes
            m_strFDOField = strFdoColName;
        }

        /// <summary>
        /// This constructor is use to construct a string with formats
        /// </summary>
        /// <param name="strToken">Mtext format string</param>
        public TextToken(string strToken)
        {
            //FDO Field with \\o{} and \\c{}
            m_strToken = strToken;
            //FDO field name only with out field codes
            m_strFDOField = "";
        }
        
        /// <summary>
        /// Is this is an expression, field or placeholder?
        /// True:   This is a String conatining an expression
        /// False:  This is a literal text string.
        /// This property is an indication to only support reading. 
        /// There is no FDO question.
        /// </summary>
        public bool Expression
        {
            get
            {
                // True whenever an FDO field name is set; null and empty names count as literal
                // text. Tokens from the one-argument constructor are therefore always literal, and
                // DoEditDialog sends them as editable.
                return ((!string.IsNullOrEmpty(m_strFDOField)) ? true : false);
            }
        }

        /// <summary>
        /// This gets or sets the mText string that this token represents.
        /// This property is returned by the default decendant accessors.
        /// This property is safe for binding.
        /// </summary>
        public string Token
        {
            get { return m_strToken; }
            set 
            {
                if (value != null)
                    m_strToken = value; 
            }
        }
        /// <summary>
        /// Gets just the token FDO field name
        /// This is read only as changing the field name
        /// could completely alter the text strings
        /// </summary>
        public string FDOField
        {
            // No setter: the field name also decides Expression, so fixing it at construction
            // keeps a token's edit mode stable.
            get { return m_strFDOField; }
        }

        /// <summary>
        /// Resource cleanup
        /// </summary>
        protected virtual void Dispose(bool bDoMemberCleanup)
        {
        }

        /// <summary>
        /// Handle dispose
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private string m_strToken;

        private string m_strFDOField;
    }

    /// <summary>
    /// Manages the fields contained in an MText object
    /// </summary>
    class TextTokenManager : IDisposable
    {
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="bSupportsRtf">True if RTF, false if not.</param>
        /// <param name="bSupportsRotation">true if underlying entity supports rotation</param>
        /// <param name="bSupportsXOffset">true if underlying entity supports X offset</param>
        /// <param name="bSupportsYOffset">true if underlying entity supports Y offset</param>
        public TextTokenManager(bool bSupportsRtf, bool bSupportsRotation, bool bSupportsXOffset, bool bSupportsYOffset)
        {
            // This overload leaves DefaultFont null and DefaultColor as Color.Empty until the
            // caller sets them; the dialog ignores a null font and keeps its own.
            m_bSupportsRtf = bSupportsRtf;
            m_bHasRotation = bSupportsRotation;
            m_bHasXOffset = bSupportsXOffset;
            m_bHasYOffset = bSupportsYOffset;
            m_rotation = 0.0f;
            m_XOffset = 0;
            m_YOffset = 0;
            m_dFontHeight = 0;
            m_TextTokenVec = new List<TextToken>();
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="bSupportsRtf">True if RTF, false if not. Rotation and offsets are not supported.</param>
        public TextTokenManager(bool bSupportsRtf)
        {
            m_bSupportsRtf = bSupportsRtf;
            m_bHasRotation = false;
            m_bHasXOffset = false;
            m_bHasYOffset = false;
            m_rotation = 0.0f;
            m_XOffset = 0;
            m_YOffset = 0;
            m_dFontHeight = 0;
            m_TextTokenVec = new List<TextToken>();
            // Fallback label style when the caller sets none: 12 point Arial in black.
            m_DefaultFont = new System.Drawing.Font("Arial", 12);
            System.Drawing.Color clr = System.Drawing.Color.Black;
            m_DefaultColor = clr;
        }

        public List<TextToken> TextTokens
        {
            get
            {
                // Rebuilds the list if it was ever null, so callers can always add tokens before
                // DoEditDialog.
                if (m_TextTokenVec == null)
                {
                    m_TextTokenVec = new List<TextToken>();
                }
                return m_TextTokenVec;
            }
        }

        /// <summary>
        /// Gets the SupportsRtf flag
        /// </summary>
        public bool SupportsRtf
        {
            get { return m_bSupportsRtf; }
        }

        /// <summary>
        /// Gets the SupportsRotation flag
        /// </summary>
        public bool SupportsRotation
        {
            get { return m_bHasRotation; }
        }

        /// <summary>
        /// Gets the SupportsXOffset flag
        /// </summary>
        public bool SupportsXOffset
        {
            get { return m_bHasXOffset; }
        }

        /// <summary>
        /// Gets the SupportsYOffset flag
        /// </summary>
        public bool SupportsYOffset
        {
            get { return m_bHasYOffset; }
        }

        public double FontHeight
        {
            get { return m_dFontHeight; }
            set 
            {
                // NaN and infinite heights are dropped. Zero is accepted here and replaced when
                // the dialog opens; negative values pass through.
                if (!Double.IsNaN(value) && !Double.IsInfinity(value))
                    m_dFontHeight = value; 
            }
        }

        public System.Drawing.Font DefaultFont
        {
            get { return m_DefaultFont; }
            set { m_DefaultFont = value; }
        }

        public System.Drawing.Color DefaultColor
        {
            get { return m_DefaultColor; }
            set { m_DefaultColor = value; }
        }

        public string SizeContext
        {
            get { return m_strSizeContext; }
            set { m_strSizeContext = value; }
        }

        /// <summary>
        /// Shows the edit dialog for the current tokens. Returns false when there are no tokens or
        /// the dialog is not accepted with OK, and true after the edits are written back.
        /// </summary>
        public bool DoEditDialog()
        {
            AcMapEditTextDialog oDlg = new AcMapEditTextDialog();

            string strMtext = "";
            //Determine if we have multiple tokens to process in this text block.
            bool bHasMultiTkn = (m_TextTokenVec.Count > 1) ? true: false;
            IList<StringToken> mpIListStrTkn = new List<StringToken>();

            // Several tokens go to the editor as a token list so fields stay read-only; a single
            // token is edited as plain text, even if it is a field.
            if (bHasMultiTkn)
            {
                foreach (TextToken tkn in m_TextTokenVec)
                {
                    string strToken = tkn.Token;
                    //The rich text edit box chokes on empty tokens so replace them with a blank
                    if (string.IsNullOrEmpty(strToken))
                    {
                        // The blank may be what comes back for an unchanged editable token, so an
                        // empty literal can become a single space after OK.
                        strToken = " ";
                    }
                    // The second argument is the read-only flag: fields are locked, literal text
                    // is editable.
                    mpIListStrTkn.Add(new StringToken(strToken, !(tkn.Expression)));
                }
            }
            else if (m_TextTokenVec.Count == 1)
            {
                strMtext = m_TextTokenVec[0].Token;
            }
            else
            {
                // Nothing to edit; the dialog is never shown.
                oDlg.Dispose();
                return false;
            }

            //Make sure the default font height is not zero because
            //that makes things choke, set it to a reasonable number
            if (m_dFontHeight == 0)
            {
                // The replacement is kept in the field, so FontHeight reads 24 afterwards.
                m_dFontHeight = 24;
            }

            // Scale is relative to a 24-unit height: height 12 gives 2.0, 24 gives 1.0, 48 gives
            // 0.5. A negative height gives a negative scale.
            oDlg.MTextFontScale = 24 / m_dFontHeight;
            oDlg.MTextFont = m_DefaultFont;
            oDlg.MTextColor = m_DefaultColor;

            if (bHasMultiTkn)
            {
                oDlg.MTextTokens = mpIListStrTkn;
            }
            else
            {
                oDlg.MText = strMtext;
            }

            oDlg.SizeUnitsContext = m_strSizeContext;

            oDlg.ShowDialog();

            if (oDlg.DialogResult == System.Windows.Forms.DialogResult.OK)
            {
                if (bHasMultiTkn)
                {
                    UpdateTextTokens(oDlg.MTextTokens);
                }
                else
                {
                    // The single token is replaced outright, whether it held literal text or a
                    // field.
                    m_TextTokenVec[0].Token = oDlg.MText;
                }

                oDlg.Dispose();
                return true;
            }
            else
            {
                oDlg.Dispose();
                return false;
            }
        }

        /// <summary>
        /// Update RTF text tokens
        /// </summary>
        /// <param name="mpIListStrTkn">tokens returned by the editor, in the order of the text tokens</param>
        /// <returns>always true</returns>
        protected bool UpdateTextTokens(IList<StringToken> mpIListStrTkn)
        {
            // Entries must come back in the order and count sent, entry i matching token i. An
            // extra editable entry would index past the end of the token list and throw
            // ArgumentOutOfRangeException.
            int iIndx = 0;
            foreach (StringToken strTkn in mpIListStrTkn)
            {
                // Read-only entries are fields; skipping them leaves the original field text
                // untouched.
                if (strTkn.ReadOnly == false)
                {
                    m_TextTokenVec[iIndx].Token = strTkn.Value;
                }
                iIndx++;
            }
            return true;
        }

        /// <summary>
        /// Resource cleanup
        /// </summary>
        /// <param name="bDoMemberCleanup">cleanup managed objects too?</param>
        protected virtual void Dispose(bool bDoMemberCleanup)
        {
        }

        /// <summary>
        /// Handles Dispose pattern.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private List<TextToken> m_TextTokenVec;
        private bool m_bSupportsRtf;
        private bool m_bHasRotation;
        private bool m_bHasXOffset;
        private bool m_bHasYOffset;
        private float m_rotation;
        private Int32 m_XOffset;
        private Int32 m_YOffset;

        private double m_dFontHeight;
        private System.Drawing.Font m_DefaultFont;
        private System.Drawing.Color m_DefaultColor;

        private string m_strSizeContext;
    }
}
