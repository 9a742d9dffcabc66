/*
 * Init creates one object of each of five MapGuide types and disposes them at once; deriving from
 * MarshalByRefObject lets the instance be called across application domains.
 */
using System;
using OSGeo.MapGuide;

namespace Renritor.Web.App
{
    public class MapGuideWorkAround : MarshalByRefObject
    {
        public MapGuideWorkAround()
        { }

        public void Init()
        {
            var test1 = new MgDateTime();
            var test2 = new MgSite();
            var test3 = new MgAgfReaderWriter();
            var test4 = new MgGeometryTypeInfo();
            var test5 = new MgHttpHeader();

            test1.Dispose();
            test2.Dispose();
            test3.Dispose();
            test4.Dispose();
            test5.Dispose();
        }
    }
}
