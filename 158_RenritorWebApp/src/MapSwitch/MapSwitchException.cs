using System;
using Renritor.Exception;

namespace Renritor.Web.App.MapSwitch
{
    /// <summary>
    /// Exception für das Laden von Kartenausschnitten.
    /// </summary>
    [Serializable]
    public class MapSwitchException : RenritorException
    {
        #region Konstruktoren

        /// <summary>
        /// Konstruktor für das Serializable Interface
        /// </summary>
        /// <param name="info">Serializeinfo.</param>
        /// <param name="context">Serialize Informationen.</param>
        private MapSwitchException(
            System.Runtime.Serialization.SerializationInfo info,
            System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
        }

        /// <summary>
        /// Konstruktor
        /// </summary>
        /// <param name="message">Fehler</param>
        public
            MapSwitchException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// Konstruktor
        /// </summary>
        /// <param name="message">Fehler</param>
        /// <param name="parameters">Fehlerparameter</param>
        public
            MapSwitchException(string message, params string[] parameters)
            : base(string.Format(System.Globalization.CultureInfo.CurrentCulture, message, parameters))
        {
        }

        /// <summary>
        /// Konstruktor
        /// </summary>
        /// <param name="message">Fehler</param>
        /// <param name="innerException">Interne Exception</param>
        public MapSwitchException(string message,
            System.Exception innerException)
            : base(message, innerException)
        {
        }

        /// <summary>
        /// Konstruktor
        /// </summary>
        /// <param name="message">Fehler</param>
        /// <param name="innerException">Interne Exception</param>
        /// <param name="parameters">Fehlerparameter</param>
        public MapSwitchException(string message,
           System.Exception innerException,
           params string[] parameters)
            : base(string.Format(System.Globalization.CultureInfo.CurrentCulture, message, parameters), innerException)
        {
        }

        #endregion
    }
}
