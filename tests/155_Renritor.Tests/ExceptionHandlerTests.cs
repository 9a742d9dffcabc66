using System;
using Renritor.Display.DisplayModelManagement;
using Renritor.ImportExport.Exceptions;
using Xunit;

namespace Renritor.Plot.Api.Tests
{
    // The plot API's exception handler chain: plot errors and, through the chain, display model errors
    // are shown on the drawing's command line; other exceptions are left to the caller.
    public partial class PlotApiTests
    {
        [Fact]
        public void PlotAndDisplayModelErrorsAreShownOthersPassedOn()
        {
            bool plotter = false, model = false, other = true;
            string output = InHost(() =>
            {
                IExceptionHandler handler = PlotApiExceptionHandler.GetHandler();
                plotter = handler.Handle(new PlotterNotFoundException("Plotter-X"));
                model = handler.Handle(new ResourceDoesNotExistException("Library://Plots/Town.DisplayModel"));
                other = handler.Handle(new InvalidOperationException());
            });
            Assert.True(plotter);
            Assert.True(model);
            Assert.False(other);
            Assert.Contains("error_PlotterNotFoundName Plotter-X", output);
            Assert.Contains("error_DisplayModelResourceDoesNotExist Library://Plots/Town.DisplayModel", output);
        }
    }
}
