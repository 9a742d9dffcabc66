using System;
using System.Collections.Generic;
using System.Globalization;

namespace Renritor.Plot.Data.Validation
{
    /// <summary>Checks the attribute values of a plot entity before it is used.</summary>
    public interface IAttributeValidator
    {
        /// <summary>Whether only changed attributes are checked.</summary>
        bool ModifiedOnly { get; set; }

        /// <summary>Whether checking stops at the first error.</summary>
        bool AbortOnFirstError { get; set; }

        /// <summary>Checks the entity; the errors found are in ValidationErrors.</summary>
        void ValidateEntity();

        IEnumerable<string> ValidationErrors { get; }
    }

    public static class ValidatorFactory
    {
        public static IAttributeValidator CreateAttributeValidator(IPlotBase plot)
        {
            if (null == plot)
                throw new ArgumentNullException("plot");
            return new PlotAttributeValidator(plot);
        }
    }

    /// <summary>
    /// A plot's attributes: it needs a name; a scale, where set, is positive; a rotation, where set,
    /// is a finite number. The plot's values are read as they are (nothing tracks changes, so
    /// ModifiedOnly checks them all too).
    /// </summary>
    internal sealed class PlotAttributeValidator : IAttributeValidator
    {
        private readonly IPlotBase plot;
        private readonly List<string> errors = new List<string>();

        public PlotAttributeValidator(IPlotBase plot)
        {
            this.plot = plot;
        }

        public bool ModifiedOnly { get; set; }

        public bool AbortOnFirstError { get; set; }

        public IEnumerable<string> ValidationErrors { get { return errors; } }

        public void ValidateEntity()
        {
            errors.Clear();
            if (string.IsNullOrEmpty(plot.Name) && Add(string.Format(CultureInfo.InvariantCulture, "The plot {0} has no name", plot.Feature.FID)))
                return;
            double scale = plot.PlotScale.Denominator;
            if (!double.IsNaN(scale) && scale <= 0 && Add(string.Format(CultureInfo.InvariantCulture, "The plot '{0}' has the invalid scale 1:{1}", plot.Name, scale)))
                return;
            if (double.IsInfinity(plot.Rotation))
                Add(string.Format(CultureInfo.InvariantCulture, "The plot '{0}' has an invalid rotation", plot.Name));
        }

        // Records the error; true where checking stops here.
        private bool Add(string error)
        {
            errors.Add(error);
            return AbortOnFirstError;
        }
    }
}
