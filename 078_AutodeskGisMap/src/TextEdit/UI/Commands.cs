/*
 * Registers three modal commands and one LISP function for label and text tools. The two
 * conversion commands open their WPF dialogs modally over the main window, and CREATESYMBOL opens
 * a symbol window without passing an owner handle. EDITFEATURELABEL looks up label info at two
 * integer arguments and hands it to the label editor.
 */
using System;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Gis.Map.Platform.Internal;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Colors;
using System.Windows;


namespace Autodesk.Gis.Map.TextEdit.UI
{
    using Application = Autodesk.AutoCAD.ApplicationServices.Application;

    public class Commands
    {
        [CommandMethod("MAPLABEL2ANN", "MAPLABEL2ANN", CommandFlags.Modal)]
        public static void ConvertLabels()
        {
            ConvertLabelsDialog convert = new ConvertLabelsDialog();
            Application.ShowModalWindow(Application.MainWindow.Handle, convert as Window);
        }

        [CommandMethod("MAPMTEXT2ANN", "MAPMTEXT2ANN", CommandFlags.Modal)]
        public static void ConvertMText()
        {
            ConvertMTextDialog convert = new ConvertMTextDialog();
            Application.ShowModalWindow(Application.MainWindow.Handle, convert as Window);
        }

        [LispFunction("EDITFEATURELABEL")]
        public static void EditLabel(ResultBuffer args)
        {
            // The first two arguments must both be Int16 values, or the function returns silently
            // without looking anything up.
            Array arrayArg = args.AsArray();
            TypedValue intpt = (TypedValue)arrayArg.GetValue(0);
            TypedValue intptMapX = (TypedValue)arrayArg.GetValue(1);

            if(intpt.TypeCode != (short)LispDataType.Int16 || intptMapX.TypeCode != (short)LispDataType.Int16)
                return;

            // The two short values are passed through unchanged as the lookup location.
            AcMapLabelInfoCollection labelInfos = MapExtensions.GetTextInfoFromLocation((short)intpt.Value, (short)intptMapX.Value);


            if (labelInfos.GetCount() == 0)
                return;


            // Only the first item's type is checked; the whole collection is passed on, and
            // ShowLabelEditor drops any entries that are not labels.
            AcMapLabelInfo labelinfo = labelInfos.GetItem(0);
            if (labelinfo.GetTextType() != LabelTextType.Label)
                return;

            TextEditApplication.ShowLabelEditor(labelInfos);
        }

        [CommandMethod("CREATESYMBOL", "CREATESYMBOL", CommandFlags.Modal)]
        public static void CreateSymbol()
        {
            Autodesk.Gis.Map.Utils.CreateSymbolWindow window = new Autodesk.Gis.Map.Utils.CreateSymbolWindow();
            Application.ShowModalWindow(window);
        }
    }
}
