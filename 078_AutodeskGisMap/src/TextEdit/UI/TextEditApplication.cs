/*
 * Manages a single MiniLabelEditor popup. While loaded, it hooks the application's message
 * pre-translation so that mouse-ups outside the editor, or a key-down whose wParam equals Esc,
 * close the editor; it also creates a MapPublishHelper, and unloading unhooks both.
 * ShowLabelEditor replaces any open editor and resets the shared MouseUps counter that the message
 * hook uses.
 */
using System;
using System.Linq;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Gis.Map.Platform.Internal;
using System.Windows.Interop;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.Gis.Map.Utils;
using System.Windows;

namespace Autodesk.Gis.Map.TextEdit.UI
{
    public class TextEditApplication : IExtensionApplication
    {
        static MiniLabelEditor labelEditor;
        static MapPublishHelper publishHelper;
        /// <summary>
        /// Counts mouse-ups outside the open editor; ShowLabelEditor and each close reset it to 0.
        /// </summary>
        internal static int MouseUps = 0;
        
        #region IExtensionApplication Members

        public void Initialize()
        {
            Autodesk.AutoCAD.ApplicationServices.Application.PreTranslateMessage += QuadatorApp_PreTranslateMessage;
            publishHelper = new MapPublishHelper();
        }

        public void Terminate()
        {
            Autodesk.AutoCAD.ApplicationServices.Application.PreTranslateMessage -= QuadatorApp_PreTranslateMessage;
            publishHelper = null;
        }

        #endregion

        #region Private Helper Methods

        static void QuadatorApp_PreTranslateMessage(object sender, PreTranslateMessageEventArgs e)
        {
            if( 0 == Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Count )
            {
                return; // we need to handle the Application.IdleAction GlobalEventHandler escalation properly.
            }

            MSG msg = e.Message;
            if (msg.message == 0x0202 && labelEditor != null) //0x0202 -//WM_LBUTTONUP
            {
                // Clicks over the editor are never counted, so they do not close it.
                if (labelEditor.IsMouseOver)
                {
                    e.Handled = false;
                    return;
                }

                if (labelEditor.IsExecutingCommand)
                {
                    return;
                }

                if( labelEditor.IsOpen )
                {
                    ++TextEditApplication.MouseUps;
                }

                // Trace: after ShowLabelEditor resets the counter, the first outside mouse-up
                // makes it 1 and the editor stays open; the second makes it 2, which closes the
                // editor and resets the count.
                if ( MouseUps > 1 )
                {
                    labelEditor.IsOpen = false;
                    MouseUps = 0;
                }
            }

            int Esc = 0x1b;
            // A key-down message whose wParam equals 0x1b closes the editor.
            if (msg.message == 0x0100 && Esc == (int)msg.wParam.ToInt64() && labelEditor != null && labelEditor.IsOpen) //0x0100 - WM_KEYDOWN
            {
                labelEditor.IsOpen = false;
                MouseUps = 0;
            }
        }

        internal static void ShowLabelEditor(AcMapLabelInfoCollection labels)
        {
            // Only one editor is kept, so the previous one is closed before its reference is
            // replaced.
            if (labelEditor != null)
            {
                labelEditor.IsOpen = false;
            }

            // do not show label editor for annotative labels.
            labelEditor = new MiniLabelEditor();
            labelEditor.LabelInfos = labels.Where(info => info.GetTextType() == LabelTextType.Label).ToList();
            labelEditor.IsOpen = true;
            MouseUps = 0;
        }

        #endregion

    }

}
