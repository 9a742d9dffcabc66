/*
 * Computes stormwater hydrology values from caller-supplied inputs: curve-number runoff depth,
 * curve-number adjustment for wetness condition and impervious cover, travel times and velocities
 * for sheet, shallow concentrated and channel flow, time of concentration, and rational-method
 * peak discharge. Each public calculation returns a bool for success and passes its result and an
 * error string by ref. A validation failure appends a line built by MsgInvalidOutputFor to that
 * string, so one string can collect messages across several calls. The runoff methods chain: the
 * weighted method runs AdjustCurveNumber and CompositeCNFromUnconnectedImperviousArea, and the
 * curve-number methods run RunoffBySCS_AssumedInitial, which calls RunoffBySCS. The only state is
 * the adjustment table, which AdjustCurveNumber fills on its first call and reuses afterwards.
 */
using System;
using System.Collections.Generic;
using AeccAntecedentWetnessConditionAdjustment = ZenroVia.BelretecAntecedentWetnessConditionAdjustment;
using AeccChannelFlowData = ZenroVia.BelretecChannelFlowData;
using AeccHydroProperties = ZenroVia.BelretecHydroProperties;
using AeccShallowConcentratedFlowData = ZenroVia.BelretecShallowConcentratedFlowData;
using AeccSheetFlowData = ZenroVia.BelretecSheetFlowData;

namespace ZenroVia
{
	//Hydraulic Section

	public class AeccHydrologyCalculations
	{
		/// <summary>
		/// Adjustment rows keyed 1 to 20, which is the curve number divided by 5. Each row holds
		/// the condition 1, 2 and 3 curve numbers for that key. The map stays empty until
		/// AdjustCurveNumber first runs.
		/// </summary>
		private SortedDictionary<uint, AeccAntecedentWetnessConditionAdjustment> m_mapWetnessConditionAdjustments;

		public AeccHydrologyCalculations()
		{
			m_mapWetnessConditionAdjustments = new SortedDictionary<uint, AeccAntecedentWetnessConditionAdjustment>();
		}

		/// <summary>
		/// Runoff depth Q = (P - Ia)^2 / ((P - Ia) + S). Rainfall, initial abstraction and
		/// retention are checked in that order, and only the first negative one is reported.
		/// RunoffInches is reset to 0 first, so it reads 0 after any failure.
		/// </summary>
		public bool RunoffBySCS(double RainfallInches, double MaxRetentionInches, double InitialAbstractionInches, ref double RunoffInches, ref string Emsg)
		{
			bool bOK = false;

			RunoffInches = 0.0;
			if(RainfallInches >= 0.0)
			{
				if(InitialAbstractionInches >= 0.0)
				{
					if(MaxRetentionInches >= 0.0)
					{
						double dCalc = RainfallInches - InitialAbstractionInches;
						// When rainfall does not exceed the initial abstraction, runoff stays 0
						// and the call still succeeds. Example: P 3, S 2, Ia 0.4 gives 2.6^2 / 4.6
						// = 1.470 inches.
						if(dCalc > 0.0)
						{
							RunoffInches = Math.Pow(dCalc, 2.0) / (dCalc + MaxRetentionInches);
						}

						bOK = true;
					}
					else
					{
						string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_MAXiMUM_RETENTION;
						Emsg += MsgInvalidOutputFor(sfield);
					}
				}
				else
				{
					string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_INITIAL_ABSTRACTION;
					Emsg += MsgInvalidOutputFor(sfield);
				}
			}
			else
			{
				string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_RAINFALL;
				Emsg += MsgInvalidOutputFor(sfield);
			}

			return bOK;
		}

		/// <summary>
		/// Initial abstraction is taken as 0.2 times the retention. For example, S 2 gives Ia 0.4
		/// before delegating.
		/// </summary>
		public bool RunoffBySCS_AssumedInitial(double RainfallInches, double MaxRetentionInches, ref double RunoffInches, ref string Emsg)
		{
			double dInitAbstraction = 0.2 * MaxRetentionInches;

			return RunoffBySCS(RainfallInches, MaxRetentionInches, dInitAbstraction, ref RunoffInches, ref Emsg);
		}

		/// <summary>
		/// Accepts curve numbers from 40 to 100, adjusts them for wetness condition, then uses S =
		/// 1000/CN - 10. Example: CN 75 at condition 2 gives S 3.333 and Ia 0.667, so P 3 yields
		/// 2.333^2 / 5.667 = 0.961 inches. CN 100 gives S 0, so all rainfall runs off. A rejected
		/// CN leaves RunoffInches as passed in.
		/// </summary>
		public bool RunoffByCurveNumber_AssumedInitial(double RainfallInches, uint CurveNumber, ref double RunoffInches, uint AntecedentWetnessCondition, ref string Emsg)
		{
			bool bOK = false;
			if(CurveNumber >= 40 && CurveNumber <= 100)
			{
				uint uAdjustedCN = AdjustCurveNumber(CurveNumber, AntecedentWetnessCondition);
				// For inputs 40 to 100 the adjusted value comes from rows 8 to 20, whose entries
				// are all at least 22. So the division never sees zero.
				double dMaxRetention = (1000.0 / uAdjustedCN) - 10.0;
				bOK = RunoffBySCS_AssumedInitial(RainfallInches, dMaxRetention, ref RunoffInches, ref Emsg);
			}
			else
			{
				string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_CURVE_NUMBER;
				Emsg += MsgInvalidOutputFor(sfield);
			}

			return bOK;
		}

		/// <summary>
		/// Returns the tabled condition 1 or condition 3 curve number for the row matching the
		/// input. Any other condition value, or an input with no matching row, returns the input
		/// unchanged.
		/// </summary>
		public uint AdjustCurveNumber(uint Condition2CurveNumber, uint AntecedentWetnessCondition)
		{
			uint ipCN = Condition2CurveNumber;

			//First Populate Map If It Is Not Populated
			if(m_mapWetnessConditionAdjustments.Count != 20)
			{
				uint nCondition1 = 0;
				uint nCondition2 = 0;
				uint nCondition3 = 0;
				uint nIdx = 0;

				for(nIdx = 1; nIdx < 21; nIdx++)
				{
					// The condition 2 value of each row is 5 times its key: key 1 holds 5, key 20
					// holds 100.
					nCondition2 = 5 * (nIdx);
					nCondition1 = 0;
					nCondition3 = 0;

					switch(nIdx)
					{
					case 1:
						{
							nCondition1 = 2;
							nCondition3 = 13;
							break;
						}
					case 2:
						{
							nCondition1 = 4;
							nCondition3 = 22;
							break;
						}
					case 3:
						{
							nCondition1 = 6;
							nCondition3 = 30;
							break;
						}
					case 4:
						{
							nCondition1 = 9;
							nCondition3 = 37;
							break;
						}
					case 5:
						{
							nCondition1 = 12;
							nCondition3 = 43;
							break;
						}
					case 6:
						{
							nCondition1 = 15;
							nCondition3 = 50;
							break;
						}
					case 7:
						{
							nCondition1 = 18;
							nCondition3 = 55;
							break;
						}
					case 8:
						{
							nCondition1 = 22;
							nCondition3 = 60;
							break;
						}
					case 9:
						{
							nCondition1 = 26;
							nCondition3 = 65;
							break;
						}
					case 10:
						{
							nCondition1 = 31;
							nCondition3 = 70;
							break;
						}
					case 11:
						{
							nCondition1 = 35;
							nCondition3 = 74;
							break;
						}
					case 12:
						{
							nCondition1 = 40;
							nCondition3 = 78;
							break;
						}
					case 13:
						{
							nCondition1 = 45;
							nCondition3 = 82;
							break;
						}
					case 14:
						{
							nCondition1 = 51;
							nCondition3 = 85;
							break;
						}
					case 15:
						{
							nCondition1 = 56;
							nCondition3 = 88;
							break;
						}
					case 16:
						{
							nCondition1 = 63;
							nCondition3 = 91;
							break;
						}
					case 17:
						{
							nCondition1 = 70;
							nCondition3 = 94;
							break;
						}
					case 18:
						{
							nCondition1 = 78;
							nCondition3 = 96;
							break;
						}
					case 19:
						{
							nCondition1 = 87;
							nCondition3 = 98;
							break;
						}
					case 20:
						{
							nCondition1 = 100;
							nCondition3 = 100;
							break;
						}
					}

					// Each case sets a nonzero condition 1 value, so all 20 rows are added.
					if(nCondition1 > 0)
					{
						AeccAntecedentWetnessConditionAdjustment ctWetAdjustment = new AeccAntecedentWetnessConditionAdjustment(nCondition1, nCondition2, nCondition3);
						m_mapWetnessConditionAdjustments.Add(nIdx, ctWetAdjustment);
					}
				}
			}

			//Now Adjust The CN
			uint caseVar = Condition2CurveNumber / 5;
			// Integer division selects the row, so CN 75 and CN 79 both use key 15 (condition 1 is
			// 56, condition 3 is 88). A CN below 5 gives key 0 and a CN above 104 gives a key
			// above 20. Neither key is found, so the CN is returned as given.
			AeccAntecedentWetnessConditionAdjustment ctFoundAdjustment;
			if(m_mapWetnessConditionAdjustments.TryGetValue(caseVar, out ctFoundAdjustment))
			{
				switch(AntecedentWetnessCondition)
				{
				case 1:
					ipCN = ctFoundAdjustment.Condition1;
					break;
				case 3:
					ipCN = ctFoundAdjustment.Condition3;
					break;
				}
			}

			return ipCN;
		}

		/// <summary>
		/// Composite = truncate((0.98 - P) × CN), where P is a fraction from 0 to 1, not a percent.
		/// Example: P 0.2 and CN 70 give 0.78 × 70 = 54.6, stored as 54. The output is preset to
		/// the pervious CN, so a failure returns it unchanged.
		/// </summary>
		public bool CompositeCNFromConnectedImperviousArea(double PercentImperviousArea, uint PerviousAreaCurveNumber, ref uint CompositeCurveNumber, ref string Emsg)
		{
			bool bOK = false;

			CompositeCurveNumber = PerviousAreaCurveNumber;
			if(PercentImperviousArea >= 0.0 && PercentImperviousArea <= 1.0)
			{
				if(PerviousAreaCurveNumber >= 40 && PerviousAreaCurveNumber <= 100)
				{
					CompositeCurveNumber = (uint)(((0.98 - PercentImperviousArea) / 1.0) * PerviousAreaCurveNumber);
					bOK = true;
				}
				else
				{
					string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_CURVE_NUMBER;
					Emsg += MsgInvalidOutputFor(sfield);
				}
			}
			else
			{
				string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_PERCENT_IMPERVIOUS_AREA;
				Emsg += MsgInvalidOutputFor(sfield);
			}

			return bOK;
		}

		/// <summary>
		/// Builds the invalid-input prefix, a space, the parameter text and a newline. Callers
		/// append it with +=, which in C# treats a null string as empty.
		/// </summary>
		public string MsgInvalidOutputFor(string Parameter)
		{
			string ipsMsg = ZenroVia.BELRETEC_HYDCALCSCS_STR_INVALID_INPUT_FOR;
			ipsMsg += " ";
			ipsMsg += Parameter;
			ipsMsg += "\n";
			return ipsMsg;
		}

		/// <summary>
		/// Factor = (interpolated value / 30) × impervious share scaled to 0 to 100. Both inputs
		/// are fractions. On failure the output is left as the caller set it.
		/// </summary>
		public bool UnconnectedImperviousAreaFactor(double UnconnectedImperviousAreaPercent, double ImperviousAreaPercent, ref double UnconnectedImperviousAreaFactor, ref string Emsg)
		{
			bool bOK = false;

			if(UnconnectedImperviousAreaPercent <= 1.0 && UnconnectedImperviousAreaPercent >= 0.0)
			{
				if(ImperviousAreaPercent <= 0.3)
				{
					double dPI = ImperviousAreaPercent * 100.0;
					double dUI = UnconnectedImperviousAreaPercent * 100.0;
					// The interpolation is piecewise linear in the unconnected percent: 100 at 0,
					// 70 at 50, 60 at 75 and 45 at 100, so adjacent pieces meet at 50 and 75.
					// Example: unconnected 0.5 and impervious 0.2 give dUI 50 → 70, and the factor
					// is 70/30 × 20 = 46.67.
					double dInterpolate = 0.0;
					//Interpolate
					if(dUI >= 0.0 && dUI < 50.0)
					{
						dInterpolate = 70.0 + ((0.6) * (50 - dUI));
					}
					else
					{
						if(dUI >= 50.0 && dUI < 75.0)
						{
							dInterpolate = 60.0 + ((0.4) * (75 - dUI));
						}
						else
						{
							if(dUI >= 75.0 && dUI <= 100.0)
							{
								dInterpolate = 45.0 + ((0.6) * (100.0 - dUI));
							}
						}
					}
					// Any dUI from 0 to 100 yields at least 45, so once both range checks pass
					// this branch always sets the factor.
					if(dInterpolate > 0.0)
					{
						UnconnectedImperviousAreaFactor = ((dInterpolate / 30.0) * dPI);
						bOK = true;
					}
				}
				else
				{
					string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_PERCENT_IMPERVIOUS_AREA;
					Emsg += MsgInvalidOutputFor(sfield);
				}
			}
			else
			{
				string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_UNCONNECTED_IMPERVIOUS_AREA;
				Emsg += MsgInvalidOutputFor(sfield);
			}

			return bOK;
		}

		/// <summary>
		/// Gets the factor above, looks up a target and lower bound for the pervious CN's band,
		/// then sets CN = truncate((target - lower)/100 × factor + pervious CN). The output is
		/// preset to the pervious CN, so any failure returns it unchanged.
		/// </summary>
		public bool CompositeCNFromUnconnectedImperviousArea(double UnconnectedImperviousAreaPercent, double ImperviousAreaPercent, uint PerviousAreaCurveNumber, ref uint CompositeCurveNumber, ref string Emsg)
		{
			bool bOK = false;

			CompositeCurveNumber = PerviousAreaCurveNumber;
			double dUnconnectedImperviousAreaFactor = 0.0;
			if(UnconnectedImperviousAreaFactor(UnconnectedImperviousAreaPercent, ImperviousAreaPercent, ref dUnconnectedImperviousAreaFactor, ref Emsg))
			{
				double dLowerBoundCN = 0.0;
				double dTargetCN = 0.0;
				// The bands are five wide and cover 40 through 99 only. Any other CN appends the
				// curve-number message and leaves the target at 0, so the method returns false.
				if(PerviousAreaCurveNumber >= 40 && PerviousAreaCurveNumber < 43)
				{
					dTargetCN = 58;
					dLowerBoundCN = 40;
				}
				else
				{
					if(PerviousAreaCurveNumber >= 43 && PerviousAreaCurveNumber < 48)
					{
						dTargetCN = 60.5;
						dLowerBoundCN = 45;
					}
					else
					{
						if(PerviousAreaCurveNumber >= 48 && PerviousAreaCurveNumber < 53)
						{
							dTargetCN = 64;
							dLowerBoundCN = 50;
						}
						else
						{
							if(PerviousAreaCurveNumber >= 53 && PerviousAreaCurveNumber < 58)
							{
								dTargetCN = 68;
								dLowerBoundCN = 55;
							}
							else
							{
								if(PerviousAreaCurveNumber >= 58 && PerviousAreaCurveNumber < 63)
								{
									dTargetCN = 71;
									dLowerBoundCN = 60;
								}
								else
								{
									if(PerviousAreaCurveNumber >= 63 && PerviousAreaCurveNumber < 68)
									{
										dTargetCN = 74.5;
										dLowerBoundCN = 65;
									}
									else
									{
										if(PerviousAreaCurveNumber >= 68 && PerviousAreaCurveNumber < 73)
										{
											dTargetCN = 78;
											dLowerBoundCN = 70;
										}
										else
										{
											if(PerviousAreaCurveNumber >= 73 && PerviousAreaCurveNumber < 78)
											{
												dTargetCN = 82;
												dLowerBoundCN = 75;
											}
											else
											{
												if(PerviousAreaCurveNumber >= 78 && PerviousAreaCurveNumber < 83)
												{
													dTargetCN = 85.5;
													dLowerBoundCN = 80;
												}
												else
												{
													if(PerviousAreaCurveNumber >= 83 && PerviousAreaCurveNumber < 88)
													{
														dTargetCN = 89;
														dLowerBoundCN = 85;
													}
													else
													{
														if(PerviousAreaCurveNumber >= 88 && PerviousAreaCurveNumber < 93)
														{
															dTargetCN = 92;
															dLowerBoundCN = 90;
														}
														else
														{
															// For 93 to 99 the target equals the lower bound, so
															// the ratio is 0 and the CN passes through
															// unchanged.
															if(PerviousAreaCurveNumber >= 93 && PerviousAreaCurveNumber < 100)
															{
																dTargetCN = 100;
																dLowerBoundCN = 100;
															}
															else
															{
																string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_CURVE_NUMBER;
																Emsg += MsgInvalidOutputFor(sfield);
															}
														}
													}
												}
											}
										}
									}
								}
							}
						}
					}
				}

				//Calculate CN
				if(dTargetCN > 0.0)
				{
					// Example: pervious CN 70 falls in the 68–72 band, so target 78 and lower 70
					// give dR 0.08. With factor 46.67 this adds 3.73, and 73.73 is stored as 73.
					double dR = (dTargetCN - dLowerBoundCN) / 100.0;
					CompositeCurveNumber = (uint)((dR * (dUnconnectedImperviousAreaFactor) + PerviousAreaCurveNumber));
					bOK = true;
				}
			}

			return bOK;
		}

		/// <summary>
		/// Builds an area-weighted curve number from the property and area pairs, then computes
		/// runoff from it. The first invalid pair appends a message and stops the loop with false.
		/// An empty list returns false with no message and zero runoff.
		/// </summary>
		public bool RunoffByWtCurveNumber_AssumedInitial(double RainfallInches, List<KeyValuePair<AeccHydroProperties, double>> PropertyAreaPairs, ref double RunoffInches, ref string Emsg)
		{
			bool bOK = false;
			RunoffInches = 0.0;

			//Get The Total Area
			double dTotalAreaAcres = 0.0;
			// The total is summed first so each pair's weight can be its share of that total.
			foreach(KeyValuePair<AeccHydroProperties, double> ipPair in PropertyAreaPairs)
			{
				dTotalAreaAcres += ipPair.Value;
			}

			uint nCalcdCN = 0;
			foreach(KeyValuePair<AeccHydroProperties, double> ipPair in PropertyAreaPairs)
			{
				AeccHydroProperties uProperty = ipPair.Key;
				uint uCurveNumber = uProperty.CurveNumber;
				uint uAntecedentWetnessConditions = (uint)uProperty.AntecedentWetnessConditions;
				double dUnconnectedImperviousAreaPercent = uProperty.UnconnectedImperviousAreaPercent;
				double dImperviousAreaPercent = uProperty.ImperviousAreaPercent;

				if(uCurveNumber >= 40)
				{
					if(uAntecedentWetnessConditions >= 1 && uAntecedentWetnessConditions <= 3)
					{
						// The wetness adjustment runs before the impervious composite, so the
						// composite starts from the adjusted CN.
						uint u2Adjusted = AdjustCurveNumber(uCurveNumber, uAntecedentWetnessConditions);
						double dTotalArea = ipPair.Value;
						if(dTotalArea > 0.0)
						{
							uint uUICN = 0;

							if(CompositeCNFromUnconnectedImperviousArea(dUnconnectedImperviousAreaPercent, dImperviousAreaPercent, u2Adjusted, ref uUICN, ref Emsg))
							{
								double dRD = dTotalArea / dTotalAreaAcres;
								double dWT = dRD * uUICN;
								// Each weighted term is truncated before it is added. Example: 3
								// acres at CN 80 and 1 acre at CN 60 give 0.75 × 80 = 60 plus 0.25
								// × 60 = 15, a total of 75.
								nCalcdCN += (uint)dWT;
								bOK = true;
							}
							else
							{
								bOK = false;
								break;
							}
						}
						else
						{
							string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_AREA;
							Emsg += MsgInvalidOutputFor(sfield);
							bOK = false;
							break;
						}
					}
					else
					{
						string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_ANTECEDENT_WETNESS;
						Emsg += MsgInvalidOutputFor(sfield);
						bOK = false;
						break;
					}
				}
				else
				{
					string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_CURVE_NUMBER;
					Emsg += MsgInvalidOutputFor(sfield);
					bOK = false;
					break;
				}
			}

			// Continuing the example, CN 75 gives S = 1000/75 - 10 = 3.333, and Ia is then taken
			// as 0.2 S.
			if(bOK)
			{
				//Now Get The Max Retention
				double dMaxRetention = (1000.0 / nCalcdCN) - 10.0;

				//Now Get The Direct Runoff For Given Rainfall
				bOK = RunoffBySCS_AssumedInitial(RainfallInches, dMaxRetention, ref RunoffInches, ref Emsg);
			}
			return bOK;
		}

		/// <summary>
		/// Sums a time for each segment from Manning's n, length, 2-year 24-hour rainfall and
		/// slope. Zero-length segments are skipped. A negative length or any out-of-range value
		/// appends a message and stops with false, keeping the partial sum. An empty list succeeds
		/// with 0.
		/// </summary>
		public bool TravelTime_SheetFlow(List<AeccSheetFlowData> SheetFlowDatas, ref double TravelTime, ref string Emsg)
		{
			bool bOK = false;
			TravelTime = 0.0;
			if(SheetFlowDatas.Count > 0)
			{
				foreach(AeccSheetFlowData ipData in SheetFlowDatas)
				{
					bool bDoCalc = false;
					if(ipData.FlowLengthFeet > 0.0)
					{
						if(ipData.ManningsN > 0.0 && ipData.ManningsN <= 1.0)
						{
							if(ipData.RainfallInches2Yr24Hr > 0.0)
							{
								if(ipData.SlopeFootPerFoot > 0.0)
								{
									bDoCalc = true;
								}
								else
								{
									string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_SLOPE;
									Emsg += MsgInvalidOutputFor(sfield);
									bOK = false;
								}
							}
							else
							{
								string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_RAINFALL;
								Emsg += MsgInvalidOutputFor(sfield);
								bOK = false;
							}
						}
						else
						{
							string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_MANNINGS_COEFFICIENT;
							Emsg += MsgInvalidOutputFor(sfield);
							bOK = false;
						}
					}
					else if(ipData.FlowLengthFeet == 0.0)
					{
						bOK = true;
					}
					else
					{
						string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_FLOW_LENGTH;
						Emsg += MsgInvalidOutputFor(sfield);
						bOK = false;
					}

					// A skipped zero-length segment sets bOK to true, so only a validation failure
					// reaches the break.
					if(bDoCalc)
					{
						// T = 0.007 (nL)^0.8 / (P2^0.5 × s^0.4). Example: n 0.15, L 100, P2 3.5, s
						// 0.01 give 0.007 × 15^0.8 = 0.0611 over 1.871 × 0.1585 = 0.2965, so the
						// segment adds 0.206.
						double dTT = 0.007 * Math.Pow(ipData.ManningsN * ipData.FlowLengthFeet, 0.8);
						double dRS = (Math.Pow(ipData.RainfallInches2Yr24Hr, 0.5)) * (Math.Pow(ipData.SlopeFootPerFoot, 0.4));
						TravelTime = TravelTime + (dTT / dRS);
						bOK = true;
					}
					else if(!bOK)
					{
						break;
					}
				}
			}
			else
			{
				bOK = true;
			}

			return bOK;
		}

		/// <summary>
		/// Uses the same skip-or-stop pattern as sheet flow. Velocity is the surface coefficient
		/// times the square root of slope, and time is length / (3600 × velocity), so feet and ft/s
		/// give hours.
		/// </summary>
		public bool TravelTime_ShallowConcentratedFlow(List<AeccShallowConcentratedFlowData> ShallowConcentratedFlowDatas, ref double TravelTime, ref string Emsg)
		{
			bool bOK = false;
			TravelTime = 0.0;
			if(ShallowConcentratedFlowDatas.Count > 0)
			{
				foreach(AeccShallowConcentratedFlowData ipData in ShallowConcentratedFlowDatas)
				{
					bool bDoCalc = false;
					if(ipData.FlowLengthFeet > 0.0)
					{
						if(ipData.SlopeFootPerFoot > 0.0)
						{
							bDoCalc = true;
						}
						else
						{
							string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_SLOPE;
							Emsg += MsgInvalidOutputFor(sfield);
							bOK = false;
						}
					}
					else if(ipData.FlowLengthFeet == 0.0)
					{
						bOK = true;
					}
					else
					{
						string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_FLOW_LENGTH;
						Emsg += MsgInvalidOutputFor(sfield);
						bOK = false;
					}

					if(bDoCalc)
					{
						bOK = true;
						double dCv = 0.0;
						// An unlisted surface type appends a message without breaking. The loop
						// moves on, and the next segment's outcome replaces bOK.
						bOK = GetCoefficientOfVelocity(ipData.SurfaceType, ref dCv);
						if(bOK)
						{
							double V = dCv * (Math.Pow(ipData.SlopeFootPerFoot, 0.5));
							// Example: paved Cv 20.3282 at slope 0.01 gives V 2.033 ft/s, so 500
							// feet adds 500 / 7319 = 0.0683 hours.
							TravelTime = TravelTime + ((ipData.FlowLengthFeet) / (3600 * V));
						}
						else
						{
							string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_SURFACE_TYPE;
							Emsg += MsgInvalidOutputFor(sfield);
						}
					}
					else if(!bOK)
					{
						break;
					}
				}
			}
			else
			{
				bOK = true;
			}

			return bOK;
		}

		/// <summary>
		/// Each valid segment overwrites the output, so the result is the last segment's velocity.
		/// Unlike the travel-time methods, zero-length segments are computed too. An invalid length
		/// or slope appends a message and returns false at once.
		/// </summary>
		public bool Velocity_ShallowConcentratedFlow(List<AeccShallowConcentratedFlowData> ShallowConcentratedFlowDatas, ref double VelocityFtSec, ref string Emsg)
		{
			bool bOK = false;
			VelocityFtSec = 0.0;
			if(ShallowConcentratedFlowDatas.Count > 0)
			{
				foreach(AeccShallowConcentratedFlowData ipData in ShallowConcentratedFlowDatas)
				{
					bool bDoCalc = false;
					if(ipData.FlowLengthFeet > 0.0)
					{
						if(ipData.SlopeFootPerFoot > 0.0)
						{
							bDoCalc = true;
						}
						else
						{
							string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_SLOPE;
							Emsg += MsgInvalidOutputFor(sfield);
						}
					}
					else if(ipData.FlowLengthFeet == 0.0)
					{
						bDoCalc = true;
					}
					else
					{
						string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_FLOW_LENGTH;
						Emsg += MsgInvalidOutputFor(sfield);
					}

					if(bDoCalc)
					{
						double dCv = 0.0;
						bOK = GetCoefficientOfVelocity(ipData.SurfaceType, ref dCv);
						if(bOK)
						{
							VelocityFtSec = dCv * (Math.Pow(ipData.SlopeFootPerFoot, 0.5));
						}
						else
						{
							string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_SURFACE_TYPE;
							Emsg += MsgInvalidOutputFor(sfield);
						}
					}
					else
					{
						bOK = false;
						break;
					}
				}
			}
			else
			{
				bOK = true;
			}

			return bOK;
		}

		/// <summary>
		/// Uses Manning's equation with hydraulic radius R = area / wetted perimeter. Each
		/// segment's time, length / (3600 × velocity), is added in hours. Zero-length segments are
		/// skipped, and the first invalid value stops the loop with false.
		/// </summary>
		public bool TravelTime_ChannelFlow(List<AeccChannelFlowData> ChannelFlowDatas, ref double TravelTime, ref string Emsg)
		{
			bool bOK = false;
			TravelTime = 0.0;
			if(ChannelFlowDatas.Count > 0)
			{
				foreach(AeccChannelFlowData ipData in ChannelFlowDatas)
				{
					bool bDoCalc = false;
					if(ipData.FlowLengthFeet > 0.0)
					{
						if(ipData.SlopeFootPerFoot > 0.0)
						{
							if(ipData.ManningsN > 0.0)
							{
								if(ipData.AreaSqFeet > 0.0)
								{
									if(ipData.WetPerimeterFeet > 0.0)
									{
										bDoCalc = true;
									}
									else
									{
										string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_WETTED_PERIMETER;
										Emsg += MsgInvalidOutputFor(sfield);
										bOK = false;
									}
								}
								else
								{
									string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_AREA;
									Emsg += MsgInvalidOutputFor(sfield);
									bOK = false;
								}
							}
							else
							{
								string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_MANNINGS_COEFFICIENT;
								Emsg += MsgInvalidOutputFor(sfield);
								bOK = false;
							}
						}
						else
						{
							string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_SLOPE;
							Emsg += MsgInvalidOutputFor(sfield);
							bOK = false;
						}
					}
					else if(ipData.FlowLengthFeet == 0.0)
					{
						bOK = true;
					}
					else
					{
						string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_FLOW_LENGTH;
						Emsg += MsgInvalidOutputFor(sfield);
						bOK = false;
					}

					if(bDoCalc)
					{
						double dR = ipData.AreaSqFeet / ipData.WetPerimeterFeet;
						// Example: area 10 and perimeter 8 give R 1.25 and R^(2/3) 1.160. With
						// slope 0.005 (root 0.0707) and n 0.04, V = 1.49 × 1.160 × 0.0707 / 0.04 =
						// 3.06 ft/s, so 1000 feet adds 0.091 hours.
						double dVelocityFtSecond = (1.49 * (Math.Pow(dR, 0.6666666666666666)) * (Math.Pow(ipData.SlopeFootPerFoot, 0.5))) / ipData.ManningsN;
						if(dVelocityFtSecond > 0.0)
						{
							TravelTime = TravelTime + (ipData.FlowLengthFeet / (3600 * dVelocityFtSecond));
						}
						bOK = true;
					}
					else if(!bOK)
					{
						break;
					}
				}
			}
			else
			{
				bOK = true;
			}

			return bOK;
		}

		/// <summary>
		/// Applies the same checks as TravelTime_ChannelFlow, but zero-length segments are computed
		/// and each segment overwrites the result. The first invalid segment appends a message and
		/// returns false.
		/// </summary>
		public bool Velocity_ChannelFlow(List<AeccChannelFlowData> ChannelFlowDatas, ref double Velocity, ref string Emsg)
		{
			bool bOK = false;
			Velocity = 0.0;
			if(ChannelFlowDatas.Count > 0)
			{
				foreach(AeccChannelFlowData ipData in ChannelFlowDatas)
				{
					bool bDoCalc = false;
					if(ipData.FlowLengthFeet > 0.0)
					{
						if(ipData.SlopeFootPerFoot > 0.0)
						{
							if(ipData.ManningsN > 0.0)
							{
								if(ipData.AreaSqFeet > 0.0)
								{
									if(ipData.WetPerimeterFeet > 0.0)
									{
										bDoCalc = true;
									}
									else
									{
										string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_WETTED_PERIMETER;
										Emsg += MsgInvalidOutputFor(sfield);
									}
								}
								else
								{
									string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_AREA;
									Emsg += MsgInvalidOutputFor(sfield);
								}
							}
							else
							{
								string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_MANNINGS_COEFFICIENT;
								Emsg += MsgInvalidOutputFor(sfield);
							}
						}
						else
						{
							string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_SLOPE;
							Emsg += MsgInvalidOutputFor(sfield);
						}
					}
					else if(ipData.FlowLengthFeet == 0.0)
					{
						bDoCalc = true;
					}
					else
					{
						string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_FLOW_LENGTH;
						Emsg += MsgInvalidOutputFor(sfield);
					}

					if(bDoCalc)
					{
						double dR = ipData.AreaSqFeet / ipData.WetPerimeterFeet;
						Velocity = (1.49 * (Math.Pow(dR, 0.6666666666666666)) * (Math.Pow(ipData.SlopeFootPerFoot, 0.5))) / ipData.ManningsN;
						bOK = true;
					}
					else
					{
						bOK = false;
						break;
					}
				}
			}
			else
			{
				bOK = true;
			}

			return bOK;
		}

		/// <summary>
		/// Runs the sheet, shallow and channel phases in that order and adds each phase's time when
		/// that phase succeeds, even if another phase failed. Returns true only when all three
		/// succeed. Messages from every phase collect in Emsg, and an empty list counts as success
		/// contributing 0.
		/// </summary>
		public bool TimeOfConcentration(List<AeccSheetFlowData> SheetFlowDatas, List<AeccShallowConcentratedFlowData> ShallowConcentratedFlowDatas, List<AeccChannelFlowData> ChannelFlowDatas, ref double TravelTime, ref string Emsg)
		{
			TravelTime = 0.0;
			double dSheetTT = 0.0;
			bool bSheetSuccess = TravelTime_SheetFlow(SheetFlowDatas, ref dSheetTT, ref Emsg);
			if(bSheetSuccess)
			{
				TravelTime = TravelTime + dSheetTT;
			}

			double dShallowTT = 0.0;
			bool bShallowSuccess = TravelTime_ShallowConcentratedFlow(ShallowConcentratedFlowDatas, ref dShallowTT, ref Emsg);
			if(bShallowSuccess)
			{
				TravelTime = TravelTime + dShallowTT;
			}

			double dChannelTT = 0.0;
			bool bChannelSuccess = TravelTime_ChannelFlow(ChannelFlowDatas, ref dChannelTT, ref Emsg);
			if(bChannelSuccess)
			{
				TravelTime = TravelTime + dChannelTT;
			}

			if(bSheetSuccess && bShallowSuccess)
			{
				return bChannelSuccess;
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// Q = C × i × A with no further factor, and C must lie in (0, 1]. Example: C 0.5, 2 in/hr
		/// and 10 acres give 10. On failure the output is left unchanged.
		/// </summary>
		public bool PeakDischargeByRational(double RunoffCoefficient, double RainfallIntensityInchesPerHour, double AreaAcres, ref double PeakDischargeCubicFeetPerSecond, ref string Emsg)
		{
			bool bOK = false;
			//QP=CIA
			if(RunoffCoefficient > 0.0 && RunoffCoefficient <= 1.0)
			{
				if(RainfallIntensityInchesPerHour > 0.0)
				{
					if(AreaAcres > 0.0)
					{
						PeakDischargeCubicFeetPerSecond = RunoffCoefficient * RainfallIntensityInchesPerHour * AreaAcres;
						bOK = true;
					}
					else
					{
						string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_AREA;
						Emsg += MsgInvalidOutputFor(sfield);
					}
				}
				else
				{
					string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_RAINFALL;
					Emsg += MsgInvalidOutputFor(sfield);
				}
			}
			else
			{
				string sfield = ZenroVia.BELRETEC_HYDCALCSCS_STR_RUNOFF_COEFFICIENT;
				Emsg += MsgInvalidOutputFor(sfield);
			}

			return bOK;
		}

		/// <summary>
		/// Maps each listed surface type to a fixed coefficient. Any other value returns false and
		/// leaves Cv unchanged, which callers report as an invalid surface type.
		/// </summary>
		private bool GetCoefficientOfVelocity(AeccShallowConcentratedFlowData.eSurfaceType kSurfaceType, ref double Cv)
		{
			bool bOK = false;
			switch(kSurfaceType)
			{
			case AeccShallowConcentratedFlowData.eSurfaceType.kPaved:
				{
					Cv = 20.3282;
					bOK = true;
					break;
				}
			case AeccShallowConcentratedFlowData.eSurfaceType.kUnpaved:
				{
					Cv = 16.1345;
					bOK = true;
					break;
				}
			case AeccShallowConcentratedFlowData.eSurfaceType.kGrassedWaterway:
				{
					Cv = 15.0;
					bOK = true;
					break;
				}
			case AeccShallowConcentratedFlowData.eSurfaceType.kNearlyBare:
				{
					Cv = 10.0;
					bOK = true;
					break;
				}
			case AeccShallowConcentratedFlowData.eSurfaceType.kCultivatedStraightRows:
				{
					Cv = 9.0;
					bOK = true;
					break;
				}
			case AeccShallowConcentratedFlowData.eSurfaceType.kShortGrassPasture:
				{
					Cv = 7.0;
					bOK = true;
					break;
				}
			case AeccShallowConcentratedFlowData.eSurfaceType.kWoodland:
				{
					Cv = 5.0;
					bOK = true;
					break;
				}
			case AeccShallowConcentratedFlowData.eSurfaceType.kForest_HeavyLitter:
				{
					Cv = 2.5;
					bOK = true;
					break;
				}
			}

			return bOK;
		}
	}
}
