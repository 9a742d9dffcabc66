/*
 * Singleton helper that reads the class GUID string from a GwsGuidClassAttribute applied directly
 * to a type, returning null when the type has no such attribute or the attribute has no usable
 * value.
 */
using System;

namespace Renritor.Map.Gws
{
   public class GwsUtils
   {
      private static GwsUtils _GwsUtils = new GwsUtils();
      private GwsUtils() { }

      public static GwsUtils Instance
      {
         get
         {
            return _GwsUtils;
         }
      }

      public string GetGwsClassGuid(Type gwsType)
      {
         if (null == gwsType)
            throw new ArgumentNullException("gwsType");

         // Passing false means attributes declared on base types are not found, and only the first
         // matching attribute is used if several are present.
         Object[] gwsAttributes =
            gwsType.GetCustomAttributes(typeof(GwsGuidClassAttribute), false);
         if (null == gwsAttributes || 0 == gwsAttributes.Length)
         {
            return null;
         }

         GwsGuidClassAttribute gwsGuidClassAttribute = gwsAttributes[0] as GwsGuidClassAttribute;
         return null == gwsGuidClassAttribute ? null : gwsGuidClassAttribute.ClassGuid;
      }
   }
}
