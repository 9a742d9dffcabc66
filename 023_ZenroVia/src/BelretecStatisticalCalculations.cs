/*
 * Fits a least-squares line to lists of DataPoint values and maps X values through a fitted line,
 * with optional base-10 log transforms on either axis. Transform can move points into log space.
 * SimpleLinearRegression then fills a RegressionStatistics and writes each point's fitted value
 * into EstimatedY. ComputeY takes those statistics and replaces each point's Y with the prediction
 * at its X. DataPoint is a struct, so list elements are changed by copying, editing and writing
 * the copy back by index.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;

namespace ZenroVia
{
    /// <summary>
    /// A value type: reading it from a list yields a copy, so setting EstimatedY on that copy has
    /// no effect until it is stored back.
    /// </summary>
    public struct DataPoint
    {
        private double m_X;
        private double m_Y;
        private bool m_bIsEstimated;
        private double m_EstimatedY;

        /// <summary>
        /// New points always start with no estimate, so replacing a point through this constructor
        /// discards any earlier EstimatedY.
        /// </summary>
        public DataPoint(double X, double Y)
        {
            m_X = X;
            m_Y = Y;
            m_bIsEstimated = false;
            m_EstimatedY = 0.0;
        }

        public double X
        {
            get { return m_X; }
            set { m_X = value; }
        }

        public double Y
        {
            get { return m_Y; }
            set { m_Y = value; }
        }

        /// <summary>
        /// Assigning any value, including 0, marks the point as estimated; nothing clears the flag
        /// except building a new point.
        /// </summary>
        public double EstimatedY
        {
            get { return m_EstimatedY; }
            set { m_EstimatedY = value; m_bIsEstimated = true; }
        }
        public bool IsEstimated
        {
            get { return m_bIsEstimated; }
        }

        /// <summary>
        /// Shows only X and Y; the estimate is not included.
        /// </summary>
        public override string ToString()
        {
            return string.Format("{0}, {1}", m_X, m_Y);
        }
    }


    /// <summary>
    /// Plain holder for the results of SimpleLinearRegression; Coefficient is the slope and
    /// Constant the intercept of Y = Constant + Coefficient*X.
    /// </summary>
    public class RegressionStatistics
    {
        private double m_AveX;
        private double m_AveY;
        private double m_SumSquaresTotal;
        private double m_SumSquaresError;
        private double m_SumSquaresRegression;
        private double m_Coefficient;
        private double m_Constant;
        private double m_R_Squared;
        private double m_R;
        private double m_StandardError;

        public RegressionStatistics()
        {
            m_AveX = 0.0;
            m_AveY = 0.0;
            m_SumSquaresTotal = 0.0;
            m_SumSquaresError = 0.0;
            m_SumSquaresRegression = 0.0;
            m_Coefficient = 0.0;
            m_Constant = 0.0;
            m_R_Squared = 0.0;
            m_R = 0.0;
            m_StandardError = 0.0;
        }

        #region getters and setters
        public double AveX
        {
            get { return m_AveX; }
            set { m_AveX = value; }
        }
        public double AveY
        {
            get { return m_AveY; }
            set { m_AveY = value; }
        }

        public double SumSquaresTotal
        {
            get { return m_SumSquaresTotal; }
            set { m_SumSquaresTotal = value; }
        }
        public double SumSquaresError
        {
            get { return m_SumSquaresError; }
            set { m_SumSquaresError = value; }
        }
        public double SumSquaresRegression
        {
            get { return m_SumSquaresRegression; }
            set { m_SumSquaresRegression = value; }
        }

        public double Coefficient
        {
            get { return m_Coefficient; }
            set { m_Coefficient = value; }
        }
        public double Constant
        {
            get { return m_Constant; }
            set { m_Constant = value; }
        }

        public double R_Squared
        {
            get { return m_R_Squared; }
            set { m_R_Squared = value; }
        }
        public double R
        {
            get { return m_R; }
            set { m_R = value; }
        }
        public double StandardError
        {
            get { return m_StandardError; }
            set { m_StandardError = value; }
        }
        #endregion
    }

    public class BelretecStatisticalCalculations
    {
        public enum eTransformationType
        {
            kNoTransformation = 0,
            kLog = 1
        };

        public BelretecStatisticalCalculations()
        {
        }

        /// <summary>
        /// Ordinary least squares: slope = sum of dx*dy over sum of dx squared, and intercept =
        /// AveY - slope*AveX. Example: points (1,2), (2,4), (3,6) give averages 2 and 4, numerator
        /// 4 and denominator 2, so slope 2, intercept 0, R squared 1, R 1 and standard error 0. An
        /// empty list returns false and leaves Stats untouched. If all X are equal, the denominator
        /// is 0 and the slope becomes NaN or infinite.
        /// </summary>
        static public bool SimpleLinearRegression(ref List<DataPoint> DataPoints, ref RegressionStatistics Stats)
        {
            bool bRetValue = false;

            int count = DataPoints.Count;

            Trace.Assert(count > 0, "DataPoints is empty!");
            if (count > 0)
            {
                double sumOfX = 0.0, sumOfY = 0;
                for (int i = 0; i < count; ++i)
                {
                    sumOfX += DataPoints[i].X;
                    sumOfY += DataPoints[i].Y;
                }

                Stats.AveX = sumOfX / count;
                Stats.AveY = sumOfY / count;

                double totalValue = 0.0;
                double totalNumerator = 0.0;
                double totalDenominator = 0.0;
                Stats.SumSquaresTotal = 0.0;
                for (int i = 0; i < count; ++i)
                {
                    double diffX = DataPoints[i].X - Stats.AveX;
                    totalDenominator += Math.Pow(diffX, 2.0);

                    double diffY = DataPoints[i].Y - Stats.AveY;
                    totalValue += diffY;

                    Stats.SumSquaresTotal += Math.Pow((DataPoints[i].Y - Stats.AveY), 2.0);

                    totalNumerator += diffX * diffY;
                }

                Stats.Coefficient = totalNumerator / totalDenominator;
                Stats.Constant = Stats.AveY - Stats.Coefficient * Stats.AveX;

                Stats.SumSquaresError = 0;
                for (int i = 0; i < count; ++i)
                {
                    // Copy, set and write back is needed because DataPoint is a struct; setting
                    // EstimatedY through the indexer directly would only change a temporary copy.
                    DataPoint localPoint = DataPoints[i];
                    localPoint.EstimatedY = (Stats.Constant + Stats.Coefficient * DataPoints[i].X);
                    DataPoints[i] = localPoint;
                    Stats.SumSquaresError += Math.Pow(DataPoints[i].Y - DataPoints[i].EstimatedY, 2.0);
                }

                Stats.SumSquaresRegression = Stats.SumSquaresTotal - Stats.SumSquaresError;
                Stats.R_Squared = Stats.SumSquaresRegression / Stats.SumSquaresTotal;
                // A slope of exactly 0 is given the negative sign, although R is 0 in that case
                // anyway.
                double sign = 1.0;
                if (Stats.Coefficient <= 0.0)
                {
                    sign = -1.0;
                }
                Stats.R = sign * Math.Sqrt(Stats.R_Squared);
                // Uses count - 2 degrees of freedom: with two points the divisor is 0 and with one
                // it is -1, giving Infinity or NaN.
                Stats.StandardError = Math.Sqrt(Stats.SumSquaresError / (count - 2));

                bRetValue = true;
            }

            return bRetValue;
        }

        /// <summary>
        /// Replaces X and/or Y with their base-10 logs in place, for example X = 100 becomes 2. A
        /// value of zero or less gives -Infinity or NaN. Each rebuilt point loses any EstimatedY.
        /// </summary>
        static public void Transform(ref List<DataPoint> DataPoints, eTransformationType kTransformationTypeX, eTransformationType kTransformationTypeY)
        {
            int count = DataPoints.Count;

            Trace.Assert(count > 0, "DataPoints is empty!");

            for (int i = 0; i < count; ++i)
            {
                switch (kTransformationTypeX)
                {
                    case eTransformationType.kLog:
                        DataPoint localPoint = DataPoints[i];
                        double x = Math.Log10(localPoint.X);
                        DataPoints[i] = new DataPoint(x, DataPoints[i].Y);
                        break;
                }

                switch (kTransformationTypeY)
                {
                    case eTransformationType.kLog:
                        DataPoint localPoint2 = DataPoints[i];
                        double y = Math.Log10(localPoint2.Y);
                        DataPoints[i] = new DataPoint(DataPoints[i].X, y);
                        break;
                }
            }
        }

        /// <summary>
        /// Log-transforms X if requested, evaluates the line, undoes the log on X, and applies 10^y
        /// when Y is in log space. Each point therefore keeps its X and gets the prediction as Y.
        /// Example: slope 0.5, intercept 1, X = 100 with both axes logged gives x = 2, y = 2, and
        /// the point becomes (100, 100). Returns true only if the list is not empty.
        /// </summary>
        static public bool ComputeY(RegressionStatistics Stats, ref List<DataPoint> DataPoints, eTransformationType kTransformationTypeX, eTransformationType kTransformationTypeY)
        {
            bool bRetValue = false;

            // Y is passed as no transformation because the existing Y values are overwritten below
            // and never read.
            Transform(ref DataPoints, kTransformationTypeX, eTransformationType.kNoTransformation);

            int count = DataPoints.Count;

            Trace.Assert(count > 0, "DataPoints is empty!");

            double coeff = Stats.Coefficient;
            double cons = Stats.Constant;
            for (int i = 0; i < count; ++i)
            {
                double y = coeff * DataPoints[i].X + cons;
                switch (kTransformationTypeY)
                {
                    case eTransformationType.kLog:
                        y = Math.Pow(10.0, y);
                        break;
                }

                double x = DataPoints[i].X;
                switch (kTransformationTypeX)
                {
                    case eTransformationType.kLog:
                        x = Math.Pow(10.0, x);
                        break;
                }
                DataPoints[i] = new DataPoint(x, y);
                bRetValue = true;
            }

            return bRetValue;
        }
    }
}
