/*
 * Tooltip whose content is generated from a XAML template that shows a parameter name and an
 * expression, parsed into WPF elements when it is constructed.
 */
using System;
using System.IO;
using System.Security;
using System.Text;
using System.Windows.Controls;
using System.Windows.Markup;
using Autodesk.Internal.Windows;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    internal class ParameterTooltip : ControlToolTip
    {
        /// <summary>
        /// Format slots: {0} takes the parameter name and {1} the expression. The markup is parsed
        /// by XamlReader, so the values must be XML-escaped before they are inserted.
        /// </summary>
        private static readonly string toolTipXaml = @"<Grid xmlns=""http://schemas.microsoft.com/winfx/2006/xaml/presentation"" 
                          xmlns:x=""http://schemas.microsoft.com/winfx/2006/xaml"">
              <StackPanel Margin=""8"">
                <TextBlock><Bold>Parameter name ({0})</Bold></TextBlock>
                <TextBlock><Bold>Expression</Bold></TextBlock>
                <TextBlock>{1}</TextBlock>
              </StackPanel>
              </Grid>";


        public ParameterTooltip(string parameterName, string expression)
        {
            // Ignore _ to display parameter name
            if (!string.IsNullOrEmpty(parameterName))
            {
                parameterName = parameterName.Replace("_", "");
            }
          
            // SecurityElement.Escape replaces characters such as < and & with entities, so an
            // expression like a<b is shown as text instead of breaking the parse.
            string strXaml = string.Format(toolTipXaml, SecurityElement.Escape(parameterName), SecurityElement.Escape(expression));
            // create a reader from the text string
            MemoryStream stream = new MemoryStream(Encoding.UTF8.GetBytes(strXaml));
            // create the tooltip content from XAML
            this.Content = XamlReader.Load(stream);

        }
    }
}
