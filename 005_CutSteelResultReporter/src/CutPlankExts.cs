/*
 * Plans how to cut required bar pieces from fixed stock lengths and reports the result.
 * calculate_planks reads tab-separated rows of name, diameter, length and count. It turns pieces
 * longer than a stock bar into full F bars plus one remainder piece. It then runs nmax attempts,
 * each ordering the pieces differently. Each attempt groups single pieces by diameter, largest
 * first, packs each group first-fit with CalculateCuts (which may also take pieces from later
 * groups), and merges runs of identical bars into patterns whose leftover is absorbed by
 * RecalculateRemain or kept as LK or W pieces. Every CutResult is appended to the shared Attempted
 * list, and the one with fewest planks, then least wasted weight, is returned.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using CutSteelResultReporter;

namespace CutSteelResultReporter
{
    /// <summary>
    /// Result of one cutting attempt: the pattern and F planks, the printable instructions, a
    /// position among all attempts and the total weight of W offcuts.
    /// </summary>
    public class CutResult
    {
        public List<Plank> Planks { get; set; } = new List<Plank>();
        public string CutSummary { get; set; } = "";
        /// <summary>
        /// 1-based position across every attempt held in Attempted, including attempts from earlier
        /// calls.
        /// </summary>
        public int Index { get; internal set; } = 1;
        /// <summary>
        /// Sum over patterns of copies times the weight of each W offcut, rounded to three
        /// decimals.
        /// </summary>
        public double WastedWeight { get; internal set; }
    }    //End Class CutResult

    public static class CutPlankExts
    {
        /// <summary>
        /// Collects the results of every calculate_planks call; it must hold a list before that
        /// method runs, since the method reads its Count and appends to it, and picks the returned
        /// result from all of it.
        /// </summary>
        public static List<CutResult> Attempted { get; internal set; }
        /// <summary>
        /// Number of stock bars CalculateCuts opened; calculate_planks resets it to 0 before each
        /// diameter group and prints it in the instruction text.
        /// </summary>
        public static int No_Of_Planks { get; set; } = 0;
        /// <summary>
        /// Parsed copy of the input rows, built as separate Plank objects so later splitting and
        /// trimming of DesiredLengths does not reach it.
        /// </summary>
        public static List<Plank> inputDatas { get; set; } = new List<Plank>();
        public static bool newStyle = true;
        /// <summary>
        /// When true, each row has one extra leading column, so name, diameter, length and count
        /// are read one column further right.
        /// </summary>
        public static bool includeSTT = true;

        public static List<Plank> CalculateCuts(this IGrouping<double, Plank> desired,
            List<IGrouping<double, Plank>> grs,
            ref List<Plank> leftplanks,
           double plank_len, double percent, double PercentInc, double largerPercent)
        {
            List<Plank> stockLengths = new List<Plank>();
            double maxPieceLength;
            maxPieceLength = plank_len;
            // Only one stock length exists, equal to plank_len, so every bar opened below has that
            // length.
            stockLengths.Add(new Plank(maxPieceLength, desired.Key));

            // Stock length, actual length, count
            List<Plank> cuts = new List<Plank>();
            foreach (Plank cut in desired)
            {
                // Pieces already taken by a larger-diameter group had their count set to 0 there
                // and are skipped here.
                if (cut.count == 0)
                {
                    continue;
                }

                // find the fist pipe length that has enough stock left for this cut
                if (!cuts.Any(plank => plank.lengthRem() >= cut.plankLength))
                {
                    // A new stock bar is opened only when no existing bar has room; each one
                    // raises No_Of_Planks.
                    cuts.Add(new Plank(stockLengths.Max(x => x.plankLength), desired.Key));
                    No_Of_Planks++;
                }
                // First fit: the piece goes into the earliest bar with enough remaining length,
                // then the loop stops so it is cut once. Example: bars with 300 and 2500 left and
                // a 1000 piece: the second bar takes it.
                foreach (var cut1 in cuts.Where(plank => plank.lengthRem() >= cut.plankLength))
                {
                    cut1.Cut(cut);
                    break;
                }
            }

            // Relabels each bar to the first other stock length that still holds its used length
            // (plankLength minus lengthRem); a bar with no such alternative keeps its length.
            foreach (var item in cuts)
            {
                double v = item.plankLength;
                foreach (var item2 in stockLengths)
                {
                    if (item2.plankLength != item.plankLength && item.plankLength - item.lengthRem() <= item2.plankLength)
                    {
                        v = item2.plankLength;
                        break;
                    }
                }
                item.plankLength = v;
            }

            /******
             * now that we already have the minimum number of lengths of stock,
             * let us see if we have some cuts smaller than the planks -- we will
             * add those as well to reduce the waste.
             *****/
            if (largerPercent > 0.001 && grs.IndexOf(desired) < grs.Count - 1)
            {
                bool proper = true;
                // Walks the groups after desired; the caller orders grs by descending diameter, so
                // these have smaller diameters. The walk stops at the first group that fails the
                // test.
                foreach (var remdlist in grs.Skip(grs.IndexOf(desired) + 1))
                {
                    // With proper true the test is IsSmallerProperDiameter, which uses
                    // largerPercent as a count of list positions, not as a percentage.
                    if (proper ? desired.Key.IsSmallerProperDiameter(remdlist.Key, largerPercent) :
                         desired.Key < remdlist.Key * (1d + (largerPercent / 100)))
                    {
                        foreach (var remdcut in remdlist)
                        {
                            foreach (var cut in cuts.Where(plank => plank.lengthRem() >= remdcut.plankLength))
                            {
                                if (remdcut.count > 0)
                                {
                                    cut.Cut(remdcut);

                                    // Count 0 marks the piece as used, so CalculateCuts skips it
                                    // when its own group is processed later.
                                    remdcut.count = 0;
                                    break;
                                }
                            }

                        }
                    }
                    else
                    {
                        break;
                    }
                }
            }
            // Empty when every piece of the group was already taken by a larger group; the caller
            // then skips the group.
            return cuts;
        }

        /// <param name="n">number</param>
        /// <param name="dL">dcon</param>
        public static bool FindNanddL(this double length, double ltc, double dia, double NoiThepD, ref double n, ref double dL)
        {
            // Returns false and leaves n and dL unchanged when the length fits in one stock bar of
            // ltc.
            if (length < ltc + 0.001)
                return false;
            // The estimate divides by ltc plus NoiThepD*dia, while the remainder counts each full
            // bar as ltc minus NoiThepD*dia. Example: length 25000, ltc 11700, dia 20, NoiThepD 5:
            // n = floor(25000/11800) = 2, dL = 25000 - 2*11600 = 1800.
            n = Math.Floor(length / (ltc + NoiThepD * dia));
            dL = length - n * (ltc - NoiThepD * dia);
            // Raises n until the remainder itself fits within one stock bar.
            while (dL > ltc + 0.001)//cannot be 12000, must be 11900 max
            {
                n++;
                dL = length - n * (ltc - NoiThepD * dia);
            }
            // The limit is NoiThepD itself, not scaled by dia; n and dL already hold their values
            // when false is returned here.
            if (dL < NoiThepD)
                return false;
            return true;
        }

        /// <param name="grkey">Remaining grouping key</param>
        public static bool IsSmallerProperDiameter(this double diameter, double grkey, double PercentInc)
        {
            // False when diameter is not in Plank.ListDiameters within 0.001, or is its first
            // entry.
            if (!Plank.ListDiameters.Any(x => x.Eq(diameter))) return false;
            double v = Plank.ListDiameters.FirstOrDefault(x => x.Eq(diameter));
            int index = Plank.ListDiameters.IndexOf(v);
            if (index <= 0) return false;
            // True when grkey is among the (int)PercentInc entries just before diameter's
            // position. Example: list [a,b,c,d,e], diameter d at index 3, PercentInc 2: Take(3)
            // gives [a,b,c], Skip(1) gives [b,c]. When PercentInc is at least index, all earlier
            // entries qualify.
            return Plank.ListDiameters.Take(index).Skip(index - (int)PercentInc).Any(x => x.Eq(grkey));
        }

        /// <param name="LargerPercent">if we can't find a perfect match for larger dimensions, we search in next dimensions by larger %</param>
        public static CutResult calculate_planks(String input, double LargerPercent = 20d, double Percent = 5d, double PercentInc = 5, double NoiThepD = 5, double luukho = 0d, double saw_width = 0d, double plankLength = 11700, int nmax = 1)
        {
            double efflength = 5000;
            // A null input falls back to the CutLength resource; rows split on newline and columns
            // on tab.
            var lines = (input ?? CutSteelResultReporter.Properties.Resources.CutLength).Split('\n').Select(x => x.Split('\t').ToList()).ToList();
            string header = "SỐ HIỆU | ĐƯỜNG KÍNH | CHIỀU DÀI | SỐ LƯỢNG";
            inputDatas = new List<Plank>();
            List<Plank> DesiredLengths = new List<Plank>();
            int grIncStt = includeSTT ? 1 : 0;
            for (int i = 0; i < lines.Count; i++)
            {
                // A row is used only with more than 3 + offset columns and non-empty name and
                // diameter cells; rows whose length or count fails to parse are also skipped.
                if (lines[i].Count > 3 + grIncStt && lines[i][grIncStt] != null && lines[i][grIncStt].ToString() != "" && lines[i][1 + grIncStt] != null && lines[i][1 + grIncStt].ToString() != "")
                {
                    var ltime = (lines[i][2 + grIncStt]?.ToString()) ?? "";
                    var cavet = lines[i][3 + grIncStt].ToString();
                    var diameter = jalviRen.Regs.ToDouble(lines[i][1 + grIncStt], 0);
                    var mis = lines[i][grIncStt] ?? "";
                    var b1 = double.TryParse(ltime, out var length);
                    var b2 = int.TryParse(cavet, out var count);
                    if (b1 && b2)
                    {
                        // plankLength is the longer of length - diameter*efflength and length cut
                        // by Percent %, rounded; realLength keeps the input. Example: length 6000,
                        // diameter 0.02, Percent 5: 5900 against 5700 gives 5900 and deltaLength
                        // 100.
                        DesiredLengths.Add(new Plank(Math.Round(Math.Max(length - diameter * efflength, length * (1 - Percent / 100)), 0), diameter) { Name = mis.Trim(), count = count, realLength = length });
                        DesiredLengths.Last().deltaLength = DesiredLengths.Last().realLength - DesiredLengths.Last().plankLength;

                        inputDatas.Add(new Plank(Math.Round(Math.Max(length - diameter * efflength, length * (1 - Percent / 100)), 0), diameter) { Name = mis.Trim(), count = count, realLength = length });
                        inputDatas.Last().deltaLength = inputDatas.Last().realLength - inputDatas.Last().plankLength;
                    }
                }
            }
            var firstpass = true;
            var morePlanks = new List<Plank>();
            foreach (var item in DesiredLengths)
            {
                // Pieces longer than one stock bar (by more than 0.1) are split into full bars
                // plus one remainder piece.
                if (item.plankLength > plankLength + 0.1)
                {
                    double n = 0d, dl = 0d;
                    // The return value is ignored; n stays 0 when the length fits a bar, which
                    // skips the split.
                    FindNanddL(item.plankLength, plankLength, item.diameter, NoiThepD, ref n, ref dl);
                    if (n > 0)
                    {
                        // A remainder equal to a whole bar becomes one more full bar, and length 0
                        // lets RemoveAll drop the piece.
                        if (dl.Eq(plankLength))
                        {
                            n++;
                            dl = 0;
                            item.plankLength = 0;
                        }
                        // Full bars go to morePlanks as one F plank per row with count n times the
                        // row count (n 2, count 3 gives 6); they skip packing and appear in every
                        // result.
                        morePlanks.Add(!firstpass ? new Plank(plankLength, item.diameter) { Name = item.Name + ".F", count = (int)n, realLength = item.realLength, PlankType = PlankType.F, Cuts = new List<Plank>() { new Plank(plankLength, item.diameter) { Name = item.Name + ".F", count = item.count, realLength = item.realLength, PlankType = PlankType.F } } }
                                         : new Plank(plankLength, item.diameter) { Name = item.Name + ".F", count = (int)n * item.count, realLength = item.realLength, PlankType = PlankType.F, Cuts = new List<Plank>() { new Plank(plankLength, item.diameter) { Name = item.Name + ".F", count = 1, realLength = item.realLength, PlankType = PlankType.F } } });
                        // The remainder replaces the piece's lengths and is packed like any other
                        // piece.
                        if (dl > 0.001)
                        {
                            item.plankLength = dl;
                            item.realLength = dl;
                        }
                        else
                            item.plankLength = dl;
                    }
                }
            }
            // Drops split pieces with no remainder and any piece shorter than 1.
            DesiredLengths.RemoveAll(x => x.plankLength < 1);
            List<CutResult> results = new List<CutResult>();

            int iterations = nmax;

            // Attempt 0 packs longest first, attempt 1 shortest first, later attempts a random
            // order; DesiredLengths is reordered in place each time.
            for (int current = 0; current < iterations; current++)
            {
                if (current == 1)
                {
                    DesiredLengths = DesiredLengths.OrderBy(x => x.plankLength).ToList();
                }
                else if (current == 0)
                {
                    DesiredLengths = DesiredLengths.OrderByDescending(x => x.plankLength).ToList();
                }
                else
                {
                    DesiredLengths.Shuffle();
                }

                // generate DesiredLengths in no orders (to match the sample result), calculate the best result

                var newplanks = new List<Plank>();
                foreach (var item in DesiredLengths)
                {
                    // Expands each row into count pieces of count 1, so packing places each
                    // physical piece separately.
                    for (int j = 0; j < item.count; j++)
                    {
                        newplanks.Add(new Plank(item.plankLength, item.diameter) { Name = item.Name.Trim(), count = 1, realLength = item.realLength });
                    }
                }

                // names
                var names = DesiredLengths.Select(x => x.Name).Distinct().ToList();

                // counts
                var counts = DesiredLengths.Select(x => newplanks.Count(d1 => d1.Name == x.Name)).ToList();

                // planks
                var C_LargerPercent = Convert.ToDouble(LargerPercent);
                var output_text = "";
                // CalculateCuts relies on this largest-diameter-first order to pull pieces of
                // later groups into leftover space.
                var planklists = newplanks.GroupBy(x => x.diameter).OrderBy(x => -x.Key).ToList();

                var current_stocks_waste = 0d;
                var planks = new List<Plank>();
                var printplanks = new List<Plank>();
                foreach (var item in planklists)
                {
                    No_Of_Planks = 0;
                    var curcuts = item.CalculateCuts(planklists, ref printplanks, plankLength, Percent, PercentInc, C_LargerPercent);
                    // Groups whose pieces were all taken by a larger group yield no bars and no
                    // text.
                    if (curcuts == null || curcuts.Count == 0)
                    {
                        continue;
                    }
                    string tr1 = "";
                    tr1 = "CUTTING INSTRUCTION: " + item.Key.ToString("0.##");
                    tr1 += "\nWILL NEED (" + No_Of_Planks + ") LENGTHS OF for cutting these items:";
                    output_text += tr1;
                    int pattern_count = 1;
                    int copies = 0;
                    List<Plank> oldcuts = new List<Plank>();
                    double lastremain = 0;
                    // Adjacent bars with equal cut lists (same order, lengths within 0.001, names
                    // ignoring case) form one pattern counted by copies; the run is written out
                    // when a different bar appears, so equal bars that are not adjacent become
                    // separate patterns.
                    foreach (var cut in curcuts)
                    {
                        var index = curcuts.IndexOf(cut);
                        if (!oldcuts.Eq(cut.Cuts))
                        {
                            if (oldcuts.Any())
                            {
                                var plank = new Plank(cut.plankLength, cut.diameter) { Name = "T" + pattern_count + ".x", count = copies, wasted = 0 };

                                output_text += "\nPattern (" + pattern_count + ") from " + cut.plankLength + "0\" lengths. Needed: " + (copies == 1 ? copies + " length" : copies + " lengths") + ". Unused " + lastremain + "\" each length\n";

                                // count_ins rewrites the pieces of oldcuts in place, so lastremain
                                // has to be taken from the bar before this call.
                                output_text += count_ins(oldcuts, saw_width, ref plank);
                                pattern_count++;



                                if (lastremain > 0.001)
                                {
                                    // Lengthens the pattern's cuts by up to PercentInc % to use up
                                    // the leftover and returns what remains.
                                    lastremain = plank.RecalculateRemain(lastremain, PercentInc);
                                    // A leftover above luukho becomes an LK piece; otherwise it
                                    // counts as wasted, and above 1 becomes a W piece whose weight
                                    // times copies adds to the waste. Example: luukho 500,
                                    // leftover 300 gives a W piece of 300.
                                    if (lastremain > luukho)
                                    {
                                        plank.Cuts.Add(new Plank(lastremain, cut.diameter) { Name = plank.Name.Replace(".x", "") + "." + PlankType.LK, count = copies, PlankType = PlankType.LK });
                                        lastremain = 0;
                                    }
                                    plank.wasted = lastremain;
                                    if (lastremain > 1)
                                    {
                                        plank.Cuts.Add(new Plank(lastremain, cut.diameter) { Name = plank.Name + "." + PlankType.W, count = copies, wasted = lastremain, PlankType = PlankType.W });
                                        current_stocks_waste += (copies * (plank.Cuts.Last()).GetWeight(lastremain));
                                    }
                                }
                                planks.Add(plank);
                                for (int k = 0; k < pattern_count; k++)
                                {
                                    printplanks.Add(new Plank(lastremain, item.Key)
                                    {
                                        Name = "T" + pattern_count + "." + (k + 1).ToString()
                                    });
                                }



                            }

                            // Restarts the run; copies++ below makes the new pattern start at 1.
                            copies = 0;




                        }
                        // oldcuts and lastremain always describe the latest bar, which the next
                        // iteration compares against or the tail below writes out.
                        oldcuts = cut.Cuts;
                        lastremain = cut.lengthRem();
                        copies++;
                    }
                    // Writes out the last run, which the loop never flushes; every bar of the
                    // group has the same stock length and diameter, so curcuts[0] supplies them.
                    var plank2 = new Plank(curcuts[0].plankLength, curcuts[0].diameter) { Name = "T" + pattern_count + ".x", count = copies, wasted = 0 };
                    output_text += "\nPattern (" + pattern_count + ") from " + curcuts[0].plankLength + "0\" lengths. Needed: " + (copies == 1 ? copies + " length" : copies + " lengths") + ". Unused " + lastremain + "\" each length\n";

                    output_text += count_ins(oldcuts, saw_width, ref plank2);

                    planks.Add(plank2);
                    if (lastremain > 0.001)
                    {
                        lastremain = plank2.RecalculateRemain(lastremain, PercentInc);
                        if (lastremain > luukho)
                        {
                            plank2.Cuts.Add(new Plank(lastremain, plank2.diameter) { Name = plank2.Name.Replace(".x", "") + "." + PlankType.LK, count = copies, PlankType = PlankType.LK });
                            lastremain = 0;
                        }
                        plank2.wasted = lastremain;
                        if (lastremain > 1)
                        {
                            plank2.Cuts.Add(new Plank(lastremain, curcuts[0].diameter) { Name = plank2.Name + "." + PlankType.W, count = copies, wasted = lastremain, PlankType = PlankType.W });
                            current_stocks_waste += copies * (plank2.Cuts.Last()).GetWeight(lastremain);
                        }
                    }
                    output_text += "\n";
                    // All bars of the group go to printplanks, with their cut lists as count_ins
                    // left them.
                    printplanks.AddRange(curcuts);
                }


                // Attempted is extended only after the loop, so indices continue from it: with 3
                // earlier results and nmax 2 the new ones get 4 and 5.
                var Result = new CutResult()
                {
                    Planks = morePlanks.Union(planks).OrderByDescending(x => x.diameter).ToList(),
                    CutSummary = output_text,
                    Index = current + 1 + Attempted.Count,
                    WastedWeight = Math.Round(current_stocks_waste, 3)
                };
                // Each cut records the diameter of the plank it is taken from.
                foreach (var plank0 in Result.Planks)
                {
                    foreach (var cut in plank0.Cuts)
                        cut.realDiameter = plank0.diameter;
                }
                results.Add(Result);
            }// end for i in iterations
            // Results accumulate across calls, so the choice below can return a result from an
            // earlier call.
            Attempted.AddRange(results);


            var res = Attempted.OrderBy(x => x.Planks.Count).FirstOrDefault();

            int minCutPlanksIndex = Attempted.IndexOf(res); // the best, feasible output

            var best2 = Attempted.OrderBy(x => x.WastedWeight).FirstOrDefault();
            int minWasteIndex = Attempted.IndexOf(best2); // the best, feasible output

            // Fewest planks (patterns plus F planks, not stock bars), ties broken by least wasted
            // weight; null when Attempted is empty.
            var best = Attempted.OrderBy(x => x.Planks.Count).ThenBy(x => x.WastedWeight).FirstOrDefault();
            int minConcludingIndex = Attempted.IndexOf(best);
            return best;
        } // end function

        /// <summary>
        /// Computes length*diameter²*π/4*7850*1e-9, using b when positive and plankLength
        /// otherwise, rounded to three decimals. Example: length 1000, diameter 20 gives 2.466.
        /// </summary>
        public static double GetWeight(this Plank plank, double b = -1) => Math.Round((b > 0 ? b : plank.plankLength) * plank.diameter * plank.diameter * Math.PI * 7850 * 1e-9 / 4, 3);
        // Moved here from PlankExts, whose WPF brushes the calculation must not need.
        /// <summary>
        /// Strictly less than the tolerance. With 0.001, 2.0 and 2.0005 are equal but 2.0 and 2.002
        /// are not. NaN on either side always gives false.
        /// </summary>
        public static bool Eq(this double a, double b, double tolerance = 0.001)
        {
            return Math.Abs(a - b) < tolerance;
        }
        /// <summary>
        /// Null counts as empty; surrounding spaces and case are ignored.
        /// </summary>
        public static bool Eq(this string a, string Cuts) => (a ?? "").Trim().ToUpper() == (Cuts ?? "").Trim().ToUpper();
        /// <summary>
        /// Counts and diameters are not compared, only length within 0.001 and name.
        /// </summary>
        public static bool Eq(this Plank a, Plank Cuts) => a.plankLength.Eq(Cuts.plankLength) && Eq(a.Name, Cuts.Name);
        /// <summary>
        /// Lists match only with equal counts and pairwise matching pieces in the same order.
        /// </summary>
        public static bool Eq(this List<Plank> a, List<Plank> Cuts) => a.Count == Cuts.Count && !a.Where((t, i) => !Eq(t, Cuts[i])).Any();





        /// <summary>
        /// Increases the plankLength of the plank with cuts to the maximum possible, under percent,
        /// reduces the remaining likewise
        /// </summary>
        public static double RecalculateRemain(this Plank plank, double lengthRem, double PercentInc = 0)
        {
            // A PercentInc of 0.001 or less returns the leftover unchanged.
            if (PercentInc <= 0.001) return lengthRem;
            Plank lastcut = null;
            // Caps are measured against these starting lengths, not against lengths already grown.
            var startLengths = plank.Cuts.Select(x => x.plankLength).ToList();
            while (lengthRem > 1.001)
            {
                lastcut = plank.Cuts.LastOrDefault(x => x != lastcut);
                // A cut may grow only while it is shorter than its starting length increased by
                // PercentInc. LastOrDefault skips only the cut just used, so two cuts can alternate.
                var maxLength = lastcut == null ? 0d : startLengths[plank.Cuts.IndexOf(lastcut)] * (1d + (PercentInc / 100));
                if (lastcut != null && lastcut.plankLength < maxLength - 0.001)
                {
                    // Growth is spread over all count pieces of the cut: dr is the smaller of the
                    // leftover and the room left times count. Example: A 3000×2 and B 2000×1,
                    // leftover 150, PercentInc 5: B reaches 2100 (dr 100), then A gets dr 50, 25
                    // each, reaching 3025, leaving 0.
                    var dr = Math.Round(Math.Min(lengthRem, (maxLength - lastcut.plankLength) * lastcut.count), 0);
                    if (dr < 1)
                    {
                        break;
                    }
                    // The per-piece increase is rounded, so the added total can differ slightly
                    // from dr while lengthRem drops by exactly dr.
                    lastcut.plankLength += (Math.Round(dr / lastcut.count, 0));
                    lengthRem -= dr;
                }
                else
                {
                    // Stops once the chosen cut reached its cap, even if another cut still has
                    // room.
                    break;
                }
            }
            return lengthRem;
        }

        /// <summary>
        /// minus sawwidth anyway
        /// </summary>
        /// <param name="a">IEnummerable of cut planks, counted</param>
        private static string count_ins(List<Plank> a, double sawwidth, ref Plank newplank)
        {
            string res = "";
            var planks = a;
            List<double> counts = new List<double>();
            foreach (var _a in planks)
            {
                // Saw width comes off every piece first, so printed and stored lengths are net of
                // it.
                _a.plankLength -= sawwidth;
            }
            // For each piece not yet counted, it and every later piece with the same exact length
            // and name are zeroed and counted. Example: A 2000, A 2000, B 1500 with saw 5 give
            // 1995[A] 2 (3990) and 1495[B] 1.
            for (int i = 0; i < planks.Count; i++)
            {
                string name = planks[i].Name;
                var l = planks[i].plankLength;
                if (l > 0)
                {
                    for (int j = i; j < planks.Count; j++)
                    {
                        if (l == (planks[j].plankLength) && name.Eq(planks[j].Name))
                        {
                            planks[j].plankLength = 0;
                            counts.Add(1);
                        }
                    }
                    double count = counts.Sum();
                    // The total in parentheses is printed only when more than one piece is cut per
                    // stock bar.
                    res += "\nCut Length: " + l + "[" + a[i].Name + "] Number cut from each stock piece: " + count +
                    (count == 1 ? "" : (count * l).ToString(" (0)")) + "\n";
                    // One summarized piece per distinct length and name, with count equal to
                    // pieces per stock bar.
                    newplank.Cuts.Add(new Plank(l, a[i].diameter) { Name = a[i].Name, count = (int)count, realLength = a[i].realLength });
                    counts = new List<double>();
                }
            }

            return res;
        }


        //Fisher-Yates shuffle
        public static void Shuffle<T>(this IList<T> list)
        {
            // Swaps each position, from the end, with a random position at or before it.
            int n = list.Count;
            while (n > 1)
            {
                n--;
                int k = rng.Next(n + 1);
                T value = list[k];
                list[k] = list[n];
                list[n] = value;
            }
        }
        /// <summary>
        /// Shared by all Shuffle calls.
        /// </summary>
        private static Random rng = new Random();


    }   // end class CutPlankExts


}   // namespace
