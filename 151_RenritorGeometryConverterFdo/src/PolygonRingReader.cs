/*
 * Splits a Renritor LineString into segments and stores a dimensionality setting, defaulting to
 * ALL, that Converter assigns before converting. CalculatePolygonSegment appends one segment's
 * points to a caller-supplied list and moves the ref start index in place, so a caller can walk a
 * ring with repeated calls. When start reaches the last point, it becomes int.MinValue to mark the
 * end of the walk.
 */
using System;
using System.Collections.Generic;
using OSGeo.FDO.Geometry;

namespace Renritor.GeometryConverter.Fdo
{
    partial class PolygonRingReader
    {
        private Renritor.GeometryConverter.API.Dimensionality _dimensionality = Renritor.GeometryConverter.API.Dimensionality.ALL;

        public Renritor.GeometryConverter.API.Dimensionality Dimensionality
        {
            get { return _dimensionality; }
            set { _dimensionality = value; }
        }

        /// <summary>
        /// With onlyCurves true, every remaining point is appended, whatever its interpretation,
        /// and Straight is returned. Otherwise a run of Straight points is taken and stops after an
        /// ArcBegin, or just before any other non-Straight point. Example: for S,S,AB,P,Q starting
        /// at 0, it returns Straight with [S,S,AB] and start=2; the next call takes AB,P,Q, returns
        /// ArcBegin and sets start to int.MinValue.
        /// </summary>
        private Renritor.Graphic.Interpretations CalculatePolygonSegment(Renritor.Graphic.LineString source, List<Renritor.Graphic.LinePoint> substring, ref int start, bool onlyCurves)
        {
            bool isArcBegin = false;
            Renritor.Graphic.Interpretations result;
            Renritor.Graphic.LinePoint item = source[start];
            Renritor.Graphic.Interpretations interpretation = item.Interpretation;
            if (!onlyCurves
                && interpretation != Renritor.Graphic.Interpretations.Straight
                && interpretation != Renritor.Graphic.Interpretations.CircularArc)
            {
                if (interpretation != Renritor.Graphic.Interpretations.ArcBegin)
                {
                    // Reached only when onlyCurves is false and the starting point is neither
                    // Straight, CircularArc nor ArcBegin.
                    throw new ArgumentException("The polygon point to start from has to be either ArcBegin or Straight, respectively.");
                }
                Renritor.Graphic.LinePoint arcStart = source[start];
                start++;
                substring.Add(arcStart);
                Renritor.Graphic.LinePoint arcMiddle = source[start];
                start++;
                substring.Add(arcMiddle);
                // start is left on the arc's end point, so the next segment begins at that shared
                // point.
                item = source[start];
                substring.Add(item);
                result = Renritor.Graphic.Interpretations.ArcBegin;
            }
            else
            {
                substring.Add(item);
                start++;
                if (start < source.Count)
                {
                    do
                    {
                        item = source[start];
                        if (item.Interpretation != Renritor.Graphic.Interpretations.Straight)
                        {
                            isArcBegin = item.Interpretation == Renritor.Graphic.Interpretations.ArcBegin;
                            if (!isArcBegin && !onlyCurves)
                            { break; }
                        }
                        substring.Add(item);
                        if (isArcBegin && !onlyCurves)
                        {
                            // start is not advanced here, so the ArcBegin point closes this run
                            // and also opens the next call's arc.
                            break;
                        }
                        start++;
                    } while (start < source.Count);

                }
                result = Renritor.Graphic.Interpretations.Straight;
            }

            // Any start at or past the last index cannot begin a new segment, so it is replaced by
            // the int.MinValue end marker.
            if (start >= source.Count - 1)
            {
                start = int.MinValue;
            }
            return result;
        }
    }
}
