/*
 * Base for URL-invoked tasks that share one Forms Application; subclasses supply Name and Execute
 * and may override ValidateParameter. RegisterSelf looks up IInvokingURLService among the
 * application's services and adds the task to it only when that service is present. The helpers
 * resolve a target document and parse delimited number lists for subclasses.
 */
using System;
using System.Linq;
using System.Collections.Specialized;
using Renritor.Forms;

namespace Renritor.Web.App.URLInvoking
{
    public abstract class AbstractTask : IInvokingTask
    {
        protected static readonly Char LIST_STRING_SPLITTER = ',';

        protected readonly bool PASS_TO_OTHERS = false;
        protected readonly bool STOP_OTHERS = true;

        protected readonly string PARAMETER_DOC = "DOC";

        protected Application mApplication;

        protected AbstractTask(Application application)
        {
            this.mApplication = application;
        }

        /// <summary>
        /// Reads mApplication, so the application must already be set when this is called.
        /// </summary>
        protected void RegisterSelf()
        {
            IInvokingURLService invokingURLService = this.mApplication.Services.GetService(typeof(IInvokingURLService)) as IInvokingURLService;
            if (invokingURLService != null)
                invokingURLService.AddTask(this);
        }

        public abstract string Name
        {
            get;
        }

        public virtual Renritor.Forms.Application Application
        {
            get
            {
                return mApplication;
            }
            set
            {
                mApplication = value;
            }
        }

        /// <summary>
        /// An empty string means the parameters are acceptable.
        /// </summary>
        public virtual string ValidateParameter(NameValueCollection parameters)
        {
            return String.Empty;
        }
        
        public abstract bool Execute(NameValueCollection parameters);
        

        #region Help
        /// <summary>
        /// A named document must exist or URLInvokingException is thrown. With no name and more or
        /// fewer than one document, the active document is preferred. Otherwise it falls back to
        /// the first document, or to null when there are none.
        /// </summary>
        protected Document Document(string documentName)
        {
            Documents documents = mApplication.Documents;
            if (!string.IsNullOrEmpty(documentName))
            {
                Document document = documents[documentName];
                if (document == null)
                {
                    throw new URLInvokingException(string.Format(Renritor.Web.App.Properties.Resources.Exception_WrongDocName, documentName));
                }
                else
                {
                    return document;
                }
            }
            else
            {
                // With exactly one document, that document is returned even if another is marked
                // active.
                if (documents.Count != 1)
                {
                    if (documents.Active != null)
                    {
                        return documents.Active;
                    }
                }

                return documents.Cast<Document>().FirstOrDefault();
            }
        }

        /// <summary>
        /// Any failure, including null input or one bad item, yields an empty array rather than a
        /// partial one. For example, "" splits to [""], which fails to parse. Parsing uses the
        /// current culture.
        /// </summary>
        protected double[] ParseDouble(string strings, char splitter)
        {
            try
            {
                string[] split = strings.Split(splitter);
                return split.Select(str => Double.Parse(str)).ToArray();
            }
            catch
            {
                return new Double[0];
            }
        }

        /// <summary>
        /// Follows the same all-or-nothing rule as ParseDouble, so "1,x" returns an empty array.
        /// </summary>
        protected long[] ParseLong(string strings, char splitter)
        {
            try
            {
                string[] split = strings.Split(splitter);
                return split.Select(str => Int64.Parse(str)).ToArray();
            }
            catch
            {
                return new Int64[0];
            }
        }
        #endregion
    }
}
