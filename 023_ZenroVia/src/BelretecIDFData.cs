/*
 * Holds rainfall values keyed by frequency and then by duration, fills in missing entries from six
 * given values, and fits three coefficients per frequency. CalculateDataFromHydro35Data stores the
 * six inputs through SetRainfall and derives the other frequencies and the 10 and 30 durations
 * with fixed weights. It then scales every stored value by 60/duration. CalculateCoefficients
 * reads that table back through GetRainfall and fills m_Bs, m_Ds and m_Es. It also sets the flag
 * that GetB, GetD, GetE and ToString check. SetRainfall and the RainfallData setter leave that
 * flag alone, so the coefficients describe the table as it stood at the last successful
 * CalculateCoefficients call.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;


namespace ZenroVia
{
    public class BelretecIDFData
    {
        /// <summary>
        /// Outer key is the frequency and inner key the duration; both are doubles matched exactly,
        /// so 5.0 and 5.0000001 are different keys.
        /// </summary>
        private Dictionary<double, Dictionary<double, double>> m_RainfallData;
        /// <summary>
        /// True only after a CalculateCoefficients run in which every frequency succeeded; GetB,
        /// GetD and GetE refuse to answer while it is false.
        /// </summary>
        private bool m_bCoefficientsCalculated;
        /// <summary>
        /// Per-frequency results of CalculateCoefficients. They are never cleared, so entries for a
        /// frequency stay after that frequency leaves the rainfall table.
        /// </summary>
        private Dictionary<double, double> m_Bs;
        private Dictionary<double, double> m_Ds;
        private Dictionary<double, double> m_Es;

        public BelretecIDFData()
        {
            m_RainfallData = new Dictionary<double, Dictionary<double, double>>();
            m_bCoefficientsCalculated = false;
            m_Bs = new Dictionary<double, double>();
            m_Ds = new Dictionary<double, double>();
            m_Es = new Dictionary<double, double>();
        }

        #region member functions
        /// <summary>
        /// Runs three stages in order, and each stage reads what the one before wrote. First it
        /// derives frequencies 5, 10, 25 and 50 from the 2 and 100 values. Then it derives
        /// durations 10 and 30 for all six frequencies, and finally it rescales every value of
        /// those frequencies by 60/duration. Entries already stored under other frequencies are
        /// left as they are. Returns false if any of the six inputs could not be stored or if any
        /// of the 24 derived values failed.
        /// </summary>
        public bool CalculateDataFromHydro35Data(double Rainfall_2_5, double Rainfall_2_15, double Rainfall_2_60, double Rainfall_100_5, double Rainfall_100_15, double Rainfall_100_60)
        {
            bool bRetValue = false;

            // The six inputs overwrite any earlier values for these keys, so a second call starts
            // again from fresh, unscaled base data.
            bool bRet_2_5 = SetRainfall(2.0, 5.0, Rainfall_2_5);
            bool bRet_2_15 = SetRainfall(2.0, 15.0, Rainfall_2_15);
            bool bRet_2_60 = SetRainfall(2.0, 60.0, Rainfall_2_60);

            bool bRet_100_5 = SetRainfall(100.0, 5.0, Rainfall_100_5);
            bool bRet_100_15 = SetRainfall(100.0, 15.0, Rainfall_100_15);
            bool bRet_100_60 = SetRainfall(100.0, 60.0, Rainfall_100_60);

            Trace.Assert(bRet_2_5 && bRet_2_15 && bRet_2_60 && bRet_100_5 && bRet_100_15 && bRet_100_60);
            if (bRet_2_5 && bRet_2_15 && bRet_2_60 && bRet_100_5 && bRet_100_15 && bRet_100_60)
            {
                // nTotal counts each derived value attempted: 3 durations times 4 frequencies here
                // plus 6 frequencies times 2 durations below, 24 in all. Success requires nSuccess
                // to reach the same count.
                ushort nTotal = 0;
                ushort nSuccess = 0;

                List<double> Frequencies = new List<double>();
                Frequencies.Add(5.0);
                Frequencies.Add(10.0);
                Frequencies.Add(25.0);
                Frequencies.Add(50.0);

                List<double> Durations = new List<double>();
                Durations.Add(5.0);
                Durations.Add(15.0);
                Durations.Add(60.0);

                // Stage one: each intermediate frequency is a weighted sum of the 100 and 2 values
                // at the same duration.
                foreach (double Duration in Durations)
                {
                    double localDuration = Duration;
                    Trace.Assert(localDuration > 0);
                    if (localDuration > 0)
                    {
                        double rainfall_100_localDuration = 0.0;
                        bool bRet_100 = GetRainfall(100.0, localDuration, out rainfall_100_localDuration);
                        Trace.Assert(bRet_100);
                        if (bRet_100)
                        {
                            double rainfall_2_localDuration = 0.0;
                            bool bRet_2 = GetRainfall(2.0, localDuration, out rainfall_2_localDuration);
                            Trace.Assert(bRet_2);
                            if (bRet_2)
                            {
                                foreach (double Frequency in Frequencies)
                                {
                                    double localFrequency = Frequency;
                                    Trace.Assert(localFrequency > 0);
                                    if (localFrequency > 0)
                                    {
                                        double C1 = 0.0;
                                        double C2 = 0.0;

                                        // The cast truncates, so only the four whole values listed
                                        // can match; any other value leaves C1 at 0 and is skipped
                                        // by the check below without counting.
                                        ushort FrequencyInt = (ushort)localFrequency;
                                        switch (FrequencyInt)
                                        {
                                            case 5:
                                                {
                                                    ++nTotal;
                                                    C1 = 0.278;
                                                    C2 = 0.674;
                                                }
                                                break;
                                            case 10:
                                                {
                                                    ++nTotal;
                                                    C1 = 0.449;
                                                    C2 = 0.496;
                                                }
                                                break;
                                            case 25:
                                                {
                                                    ++nTotal;
                                                    C1 = 0.669;
                                                    C2 = 0.293;
                                                }
                                                break;
                                            case 50:
                                                {
                                                    ++nTotal;
                                                    C1 = 0.835;
                                                    C2 = 0.146;
                                                }
                                                break;
                                        }
                                        Trace.Assert(C1 > 0.0);
                                        if (C1 > 0.0)
                                        {
                                            // Example: with a 100 value of 0.8 and a 2 value of
                                            // 0.4 at duration 5, frequency 5 gets 0.278*0.8 +
                                            // 0.674*0.4 = 0.2224 + 0.2696 = 0.492.
                                            double rainfallSum = C1 * rainfall_100_localDuration + C2 * rainfall_2_localDuration;

                                            bool bRet = SetRainfall(localFrequency, localDuration, rainfallSum);
                                            Trace.Assert(bRet);
                                            if (bRet)
                                            {
                                                ++nSuccess;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                // Stage two covers all six frequencies, so 2 and 100 are added after stage one,
                // which had to skip them because they were its inputs.
                Frequencies.Add(2.0);
                Frequencies.Add(100.0);

                List<double> localDurations60 = new List<double>();
                localDurations60.Add(10.0);
                localDurations60.Add(30.0);

                foreach (double Frequency in Frequencies)
                {
                    double localFrequency = Frequency;
                    Trace.Assert(localFrequency > 0);
                    if (localFrequency > 0)
                    {
                        foreach (double localDuration60 in localDurations60)
                        {
                            double localDuration60a = localDuration60;
                            double localDuration15 = 0.0, localDuration5 = 0.0, C2 = 0.0, C1 = 0.0;

                            ushort localDuration60Int = (ushort)localDuration60a;
                            // Duration 10 is built from the 15 and 5 values, and duration 30 from
                            // the 60 and 15 values. The names localDuration15 and localDuration5
                            // just hold the first and second source durations of each pair.
                            switch (localDuration60Int)
                            {
                                case 10:
                                    {
                                        ++nTotal;
                                        C1 = 0.59;
                                        localDuration15 = 15.0;
                                        C2 = 0.41;
                                        localDuration5 = 5.0;
                                    }
                                    break;
                                case 30:
                                    {
                                        ++nTotal;
                                        C1 = 0.49;
                                        localDuration15 = 60.0;
                                        C2 = 0.51;
                                        localDuration5 = 15.0;
                                    }
                                    break;
                            }
                            if (localDuration60 > 0)
                            {
                                double rainfall15 = 0.0;
                                bool bRet15 = GetRainfall(localFrequency, localDuration15, out rainfall15);
                                Trace.Assert(bRet15);
                                if (bRet15)
                                {
                                    double rainfall5 = 0.0;
                                    bool bRet5 = GetRainfall(localFrequency, localDuration5, out rainfall5);
                                    Trace.Assert(bRet5);
                                    if (bRet5)
                                    {
                                        // Example for duration 10: with 0.9 stored at 15 and 0.5
                                        // at 5, the result is 0.59*0.9 + 0.41*0.5 = 0.531 + 0.205
                                        // = 0.736.
                                        double rainfall60 = C1 * rainfall15 + C2 * rainfall5;

                                        bool bRet60 = SetRainfall(localFrequency, localDuration60, rainfall60);
                                        Trace.Assert(bRet60);
                                        if (bRet60)
                                        {
                                            ++nSuccess;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                // Stage three: the duration list now holds 5, 15, 60, 10 and 30, so every value
                // derived above is included in the rescaling. These writes are not counted in
                // nTotal or nSuccess.
                Durations.Add(10.0);
                Durations.Add(30.0);
                foreach (double Frequency in Frequencies)
                {
                    double localFrequency = Frequency;
                    Trace.Assert(localFrequency > 0);
                    if (localFrequency > 0)
                    {
                        foreach (double Duration in Durations)
                        {
                            double localDuration = Duration;
                            Trace.Assert(localDuration > 0);
                            if (localDuration > 0)
                            {
                                double rainfall = 0.0;
                                bool bRet = GetRainfall(localFrequency, localDuration, out rainfall);
                                Trace.Assert(bRet);
                                if (bRet)
                                {
                                    // The 60-duration values stay the same, and shorter durations
                                    // are scaled up. For example, 0.736 at duration 10 becomes
                                    // 0.736*6 = 4.416. This rescaling runs once per call on the
                                    // values just written.
                                    rainfall *= 60.0 / localDuration;
                                    SetRainfall(localFrequency, localDuration, rainfall);
                                }
                            }
                        }
                    }
                }

                // Fails when any derived value was missing or could not be stored; a partial table
                // may still have been written.
                Trace.Assert((nTotal > 0) && (nSuccess == nTotal));
                if ((nTotal > 0) && (nSuccess == nTotal))
                {
                    bRetValue = true;
                }
            }

            return bRetValue;
        }
        /// <summary>
        /// Fits each frequency's durations with a curve R(t) = B/(t+D)^E. The fit uses the shortest
        /// (t1), a middle (t2) and the longest (t3) stored duration and their log rainfalls. D is
        /// found by a stepped search. E is the log slope between t2 and t3, and B is chosen so the
        /// curve passes exactly through the t3 value.
        /// </summary>
        public bool CalculateCoefficients()
        {
            bool bRetValue = false;

            // Cleared first, so a failed run leaves the getters refusing even if an earlier run
            // had succeeded.
            m_bCoefficientsCalculated = false;
            ushort nTotal = 0;
            ushort nSuccess = 0;
            foreach (KeyValuePair<double, Dictionary<double, double>> kvp in m_RainfallData)
            {
                double Frequency = (double)kvp.Key;
                Trace.Assert(Frequency > 0);
                if (Frequency > 0)
                {
                    double t1 = 0.0;
                    double t2 = 0.0;
                    double t3 = 0.0;

                    Dictionary<double, double> rainfallData = kvp.Value;
                    // A sorted copy puts durations in ascending order, so the first key is the
                    // shortest and the last is the longest; the stored table is not reordered.
                    SortedDictionary<double, double> sortedRainfallData = new SortedDictionary<double, double>(rainfallData);

                    // count is the index of the last entry. With a single duration it is 0, so
                    // only t1 is set and t3 stays 0. The lookup at t3 then fails unless a 0
                    // duration exists.
                    int count = sortedRainfallData.Count - 1;
                    int localCount = 0;
                    foreach (KeyValuePair<double, double> localKvp in sortedRainfallData)
                    {
                        if (localCount == 0)
                        {
                            t1 = localKvp.Key;
                        }
                        else
                        {
                            if (localCount == count)
                            {
                                t3 = localKvp.Key;
                            }
                        }

                        ++localCount;
                    }

                    bool bM = false;
                    // tm is half the span between t1 and t3, not its midpoint. For durations 5 to
                    // 60 it is 27.5.
                    double tm = (t3 - t1) / 2;
                    int tmppos = count - 1;
                    localCount = 0;
                    // t2 is the first key above t1 that reaches tm, or the key at index count-1 if
                    // that index comes first. Example: for keys 5, 10, 15, 30, 60, tm is 27.5 and
                    // tmppos is 3, so 30 is chosen. With only two durations, index 0 matches first
                    // and t2 equals t1.
                    foreach (KeyValuePair<double, double> localKvp in sortedRainfallData)
                    {
                        if (!bM && localKvp.Key > t1 && localKvp.Key >= tm)
                        {
                            t2 = localKvp.Key;
                            break;
                        }
                        else
                        {
                            if (!bM && localCount == tmppos)
                            {
                                t2 = localKvp.Key;
                                break;
                            }
                        }

                        ++localCount;
                    }

                    ++nTotal;

                    double rainfall_t1 = 0.0;
                    bool bIsRainfall_t1 = GetRainfall(Frequency, t1, out rainfall_t1);
                    double rainfall_t2 = 0.0;
                    bool bIsRainfall_t2 = GetRainfall(Frequency, t2, out rainfall_t2);
                    double rainfall_t3 = 0.0;
                    bool bIsRainfall_t3 = GetRainfall(Frequency, t3, out rainfall_t3);
                    Trace.Assert(bIsRainfall_t1 && bIsRainfall_t2 && bIsRainfall_t3);
                    if (bIsRainfall_t1 && bIsRainfall_t2 && bIsRainfall_t3)
                    {
                        // Natural logs of the rainfall; a value of zero or less yields -Infinity
                        // or NaN, which then flows into the slopes.
                        double G1 = Math.Log(rainfall_t1);
                        double G2 = Math.Log(rainfall_t2);
                        double G3 = Math.Log(rainfall_t3);

                        double t1_ = 0.0, t2_ = 0.0, t3_ = 0.0, slope1 = 0.0, slope2 = 0.0, min = 0.0, D = 0.0;
                        double Epsilon;
                        // Tries D = 0.1, 0.2, ... below 1001 and stops at the first D where the
                        // log-log slope from t1 to t2 is at least the slope from t2 to t3. The
                        // step is added repeatedly, so D can carry small floating-point drift.
                        for (Epsilon = 0.1; Epsilon < 1001.0; Epsilon += 0.1)
                        {
                            t1_ = Math.Log(t1 + Epsilon);
                            t2_ = Math.Log(t2 + Epsilon);
                            t3_ = Math.Log(t3 + Epsilon);

                            slope1 = (G1 - G2) / (t2_ - t1_);
                            slope2 = (G2 - G3) / (t3_ - t2_);

                            // If no D passes, min and D stay 0 and the calculation below yields B
                            // equal to the rainfall at t3 with D and E of 0. The entry still
                            // counts as a success.
                            if (slope1 >= slope2)
                            {
                                min = slope2;
                                D = Epsilon;
                                break;
                            }
                        }

                        // Solves ln R(t3) = ln B - E*ln(t3+D) for ln B, using the t3_ from the
                        // chosen D, so the curve reproduces the t3 value exactly.
                        double logE = min * t3_ + G3;
                        double E = Math.Exp(logE);

                        // The local E is the multiplier and goes into m_Bs, D into m_Ds, and the
                        // slope min into m_Es; GetB, GetD and GetE return them under those names.
                        m_Bs[Frequency] = E;
                        m_Ds[Frequency] = D;
                        m_Es[Frequency] = min;

                        ++nSuccess;
                    }
                }
            }

            // An empty table gives nTotal 0 and therefore false.
            Trace.Assert((nTotal > 0) && (nSuccess == nTotal));
            if ((nTotal > 0) && (nSuccess == nTotal))
            {
                bRetValue = true;

                m_bCoefficientsCalculated = true;
            }

            return bRetValue;
        }
        /// <summary>
        /// Returns the stored inner dictionary itself, so changes made through it alter this
        /// object's table without resetting the coefficient flag.
        /// </summary>
        public bool GetDurationData(double Frequency, out Dictionary<double, double> DurationData)
        {
            return m_RainfallData.TryGetValue(Frequency, out DurationData);
        }
        /// <summary>
        /// Returns false and sets Rainfall to 0 when either the frequency or the duration key is
        /// missing.
        /// </summary>
        public bool GetRainfall(double Frequency, double Duration, out double Rainfall)
        {
            bool bRetValue = false;

            Rainfall = 0.0;

            Dictionary<double, double> durationData = new Dictionary<double, double>();
            double rainfall = 0.0;
            if (m_RainfallData.TryGetValue(Frequency, out durationData) &&
                durationData.TryGetValue(Duration, out rainfall))
            {
                Rainfall = rainfall;
                bRetValue = true;
            }

            return bRetValue;
        }
        /// <summary>
        /// Creates the inner dictionary the first time a frequency is seen, and adds or overwrites
        /// the duration entry. Both paths return true. The coefficients are not recalculated or
        /// invalidated.
        /// </summary>
        public bool SetRainfall(double Frequency, double Duration, double Rainfall)
        {
            bool bRetValue = false;

            Dictionary<double, double> durationData = null;
            if (m_RainfallData.ContainsKey(Frequency))
            {
                m_RainfallData.TryGetValue(Frequency, out durationData);
            }
            else
            {
                durationData = new Dictionary<double, double>();
                m_RainfallData.Add(Frequency, durationData);
            }
            Trace.Assert(durationData != null, "DurationData is null!");
            if (durationData != null)
            {
                if (durationData.ContainsKey(Duration))
                {
                    durationData[Duration] = Rainfall;
                    bRetValue = true;
                }
                else
                {
                    durationData.Add(Duration, Rainfall);
                    bRetValue = true;
                }
            }

            return bRetValue;
        }

        /// <summary>
        /// Returns the multiplier of the fitted curve. Returns false with 0 when coefficients are
        /// not calculated or the frequency has no entry. Trace.Assert reports either case first.
        /// </summary>
        public bool GetB(double Frequency, out double CoefficientB)
        {
            bool bRetValue = false;

            CoefficientB = 0.0;

            Trace.Assert(m_bCoefficientsCalculated);
            if (m_bCoefficientsCalculated)
            {
                Trace.Assert(m_Bs.ContainsKey(Frequency));
                if (m_Bs.ContainsKey(Frequency))
                {
                    double B = 0.0;
                    bool bRet = m_Bs.TryGetValue(Frequency, out B);
                    Trace.Assert(bRet);
                    if (bRet)
                    {
                        CoefficientB = B;
                        bRetValue = true;
                    }
                }
            }

            return bRetValue;
        }
        /// <summary>
        /// Returns the duration offset found by the search in CalculateCoefficients, with the same
        /// false-and-0 cases as GetB.
        /// </summary>
        public bool GetD(double Frequency, out double CoefficientD)
        {
            bool bRetValue = false;

            CoefficientD = 0.0;

            Trace.Assert(m_bCoefficientsCalculated);
            if (m_bCoefficientsCalculated)
            {
                Trace.Assert(m_Ds.ContainsKey(Frequency));
                if (m_Ds.ContainsKey(Frequency))
                {
                    double D = 0.0;
                    bool bRet = m_Ds.TryGetValue(Frequency, out D);
                    Trace.Assert(bRet);
                    if (bRet)
                    {
                        CoefficientD = D;
                        bRetValue = true;
                    }
                }
            }

            return bRetValue;
        }
        /// <summary>
        /// Returns the exponent of the fitted curve, with the same false-and-0 cases as GetB.
        /// </summary>
        public bool GetE(double Frequency, out double CoefficientE)
        {
            bool bRetValue = false;

            CoefficientE = 0.0;

            Trace.Assert(m_bCoefficientsCalculated);
            if (m_bCoefficientsCalculated)
            {
                Trace.Assert(m_Es.ContainsKey(Frequency));
                if (m_Es.ContainsKey(Frequency))
                {
                    double E = 0.0;
                    bool bRet = m_Es.TryGetValue(Frequency, out E);
                    Trace.Assert(bRet);
                    if (bRet)
                    {
                        CoefficientE = E;
                        bRetValue = true;
                    }
                }
            }

            return bRetValue;
        }
        #endregion

        #region member variables
        /// <summary>
        /// Replacing the table keeps the current coefficients and their flag, so
        /// CalculateCoefficients must be run again before the getters reflect the new data.
        /// </summary>
        public Dictionary<double, Dictionary<double, double>> RainfallData
        {
            get { return m_RainfallData; }
            set { m_RainfallData = value; }
        }

        public bool CoefficientsCalculated
        {
            get { return m_bCoefficientsCalculated; }
        }
        #endregion

        /// <summary>
        /// Dictionary does not override Equals, so two objects are equal only when they share one
        /// rainfall dictionary, for example through the RainfallData setter. Coefficients are not
        /// compared. A null or an object of another type is unequal.
        /// </summary>
        public override bool Equals(object obj)
        {
            BelretecIDFData rhs = obj as BelretecIDFData;
            if (rhs == null)
                return false;

            return m_RainfallData.Equals(rhs.RainfallData);
        }

        /// <summary>
        /// Hashes the shared dictionary reference, matching Equals, which compares that same
        /// reference.
        /// </summary>
        public override int GetHashCode()
        {
            return m_RainfallData.GetHashCode();
        }

        /// <summary>
        /// Builds a multi-line report, one block per frequency in the dictionary's enumeration
        /// order. Each block gives the coefficients or a not-calculated label, then one
        /// tab-indented line per duration, unsorted.
        /// </summary>
        public override string ToString()
        {
            string RetValue = ZenroVia.BELRETEC_HYDCALCSCS_STR_IDF_DATA;

            RetValue += ":\n";

            double B = 0.0;
            double D = 0.0;
            double E = 0.0;
            bool bIsB = false;
            bool bIsD = false;
            bool bIsE = false;
            foreach (KeyValuePair<double, Dictionary<double, double>> kvp in m_RainfallData)
            {
                RetValue += ZenroVia.BELRETEC_HYDCALCSCS_STR_FREQUENCY;
                RetValue += " = ";
                RetValue += kvp.Key.ToString();
                RetValue += " ";
                RetValue += ZenroVia.BELRETEC_HYDCALCSCS_STR_YR;
                RetValue += ":\n";
                RetValue += ZenroVia.BELRETEC_HYDCALCSCS_STR_COEFFICIENTS;
                RetValue += ": ";
                // When the flag is set but a frequency was added after the last fit, the getters
                // fail (asserting) and the not-calculated label is written for that frequency.
                if (m_bCoefficientsCalculated)
                {
                    bIsB = GetB(kvp.Key, out B);
                    bIsD = GetD(kvp.Key, out D);
                    bIsE = GetE(kvp.Key, out E);
                    Trace.Assert(bIsB && bIsD && bIsE);
                    if (bIsB && bIsD && bIsE)
                    {
                        RetValue += "B = ";
                        RetValue += B.ToString();
                        RetValue += "; D = ";
                        RetValue += D.ToString();
                        RetValue += "; E = ";
                        RetValue += E.ToString();
                        RetValue += "\n";
                    }
                    else
                    {
                        RetValue += ZenroVia.BELRETEC_HYDCALCSCS_STR_NOT_CALCULATED;
                        RetValue += "\n";
                    }
                }
                else
                {
                    RetValue += ZenroVia.BELRETEC_HYDCALCSCS_STR_NOT_CALCULATED;
                    RetValue += "\n";
                }
                foreach (KeyValuePair<double, double> kvp2 in kvp.Value)
                {
                    RetValue += "\t";
                    RetValue += ZenroVia.BELRETEC_HYDCALCSCS_STR_DURATION;
                    RetValue += " = ";
                    RetValue += kvp2.Key.ToString();
                    RetValue += " ";
                    RetValue += ZenroVia.BELRETEC_HYDCALCSCS_STR_MIN;
                    RetValue += "; ";
                    RetValue += ZenroVia.BELRETEC_HYDCALCSCS_STR_RAINFALL;
                    RetValue += " = ";
                    RetValue += kvp2.Value.ToString();
                    RetValue += " ";
                    RetValue += ZenroVia.BELRETEC_HYDCALCSCS_STR_IN;
                    RetValue += "\n";
                }
            }

            return RetValue;
        }
    }
}
