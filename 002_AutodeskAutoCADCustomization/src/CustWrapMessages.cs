using System;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Class that communicates with the Core Console that wraps messages. Messages can
    /// come either from the Core Engine or from exceptions from this API. All messages
    /// are handled through the Host services interface.
    ///
    /// NOTE: THIS CLASS WORKS WITH THE HOST SERVICES, SO IT MUST MAKE SURE THE HOST SERVICES ARE
    /// VALID.
    /// </summary>
    internal class CustWrapMessages
    {
        public CustWrapMessages()
        {
        }

        public void Show(String message, String title)
        {
            // With no host services, messages are silently dropped rather than raising an error.
            if (CustomizationSection.HostServices != null)
            {
                CustomizationSection.HostServices.DisplayMessage(message, title);
            }
        }

        public void WriteMessage(String message)
        {
            if (CustomizationSection.HostServices != null)
            {
                CustomizationSection.HostServices.WriteMessage(message);
            }
        }
    }
}
