/*
 * Composite task that validates and runs a fixed array of child tasks in order, passing every
 * child the same parameters. It keeps one Application shared by itself and all its children. Child
 * Execute results are ignored, and the combined Execute always returns STOP_OTHERS.
 */
using System.Collections.Specialized;
using System.Linq;
using System.Text;

namespace Renritor.Web.App.URLInvoking.Tasks
{
    public class CombineTask : AbstractTask
    {
        private readonly IInvokingTask[] tasks;
        private readonly string name;

        public CombineTask(string name, IInvokingTask[] tasks)
            : this(name, tasks, true)
        { }

        /// <summary>
        /// The application comes from the first AbstractTask child, and other task types are
        /// skipped; an empty array gives null. Passing true for registered needs a non-null
        /// application.
        /// </summary>
        public CombineTask(string name, IInvokingTask[] tasks, bool registered)
            : base(tasks.Length > 0 ? tasks.OfType<AbstractTask>().Select(task=>task.Application).FirstOrDefault(): null)
        {
            this.tasks = tasks;
            this.name = name;

            // Pushes the chosen application onto every child, including children that had a
            // different one.
            foreach (IInvokingTask each in tasks)
            {
                each.Application = this.mApplication;
            }

            if (registered)
            {
                this.RegisterSelf();
            }
        }

        public override string Name
        {
            get { return name; }
        }

        /// <summary>
        /// Only the setter is overridden, so reads still come from the base getter.
        /// </summary>
        public override Forms.Application Application
        {
            set
            {
                foreach (IInvokingTask each in tasks)
                {
                    each.Application = value;
                }
                base.Application = value;
            }
        }

        /// <summary>
        /// Non-empty child messages are joined with ';'. For example, "", "A" and "B" give "A;B",
        /// and an empty result means every child passed.
        /// </summary>
        public override string ValidateParameter(NameValueCollection parameters)
        {
            StringBuilder sb = new StringBuilder();

            foreach (IInvokingTask each in tasks)
            {
                string tmp = each.ValidateParameter(parameters);

                if (!string.IsNullOrEmpty(tmp))
                {
                    if (sb.Length != 0)
                    {
                        sb.Append(';');
                    }
                    sb.Append(tmp);
                }
            }

            return sb.ToString();
        }

        public override bool Execute(NameValueCollection parameters)
        {
            foreach (IInvokingTask each in tasks)
            {
                each.Execute(parameters);
            }

            return STOP_OTHERS;
        }
    }
}
