/*
 * Defines a command contract that can be executed and exposes a resource key and text, an enabled
 * flag, and the exceptions collected during execution.
 */
using System;
using System.Collections.Generic;

namespace Renritor.Plot.Web.Components.PlotLibrary.Command
{
    public interface IPltCommand
    {
        void Execute();
        string ResourceKey { get; }
        string ResourceText { get; }
        bool Enabled { get; set; }
        ICollection<System.Exception> ExceptionsDuringExecution { get; }
    }

    public enum PreviewType { PNG, DWF, None }
}
