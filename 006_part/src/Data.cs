/*
 * Returns fixed lookup tables, building a fresh array on each call: damage type labels, 31 range
 * values, and 16 target locations with matching penalties. The name-building methods pair these
 * tables by index, so range values must stay 31 long and target names and penalties must keep the
 * same order and length.
 */
using System;

public static class Data
{
    public static string[] GetDamageTypes()
    {
        return new string[] { "pi-", "pi", "pi+", "pi++" };
    }

    public static string[] GetRangeNames()
    {
        // The loop assumes exactly 31 ranges and labels index i with penalty -i, so index 3 gives
        // "7 (-3)".
        String[] lNames = new String[31];
        int[] lRanges = GetRanges();
        lNames[0] = lRanges[0] + " (0)";
        for (int i = 1; i < 31; i++)
        {
            lNames[i] = lRanges[i] + " (-" + i + ")";
        }
        return lNames;
    }

    public static int[] GetRanges()
    {
        return new int[] { 2, 3, 5, 7, 10, 15, 20, 30, 50, 70, 100, 150, 200, 300, 500, 700, 1000, 1500, 2000, 3000, 5000, 7000, 10000, 15000, 20000, 30000, 50000, 70000, 100000, 150000, 200000 };
    }

    public static string[] GetTargetNamesWithPenalty()
    {
        String[] lNames = GetTargetNames();
        int[] lPenalties = GetTargetPenalties();
        String[] lNamesWithPenalty = new String[lNames.Length];
        for (int i = 0; i < lNames.Length; i++)
        {
            // Index 1 gives "Eye (-9)", and a shorter penalty list would throw here.
            lNamesWithPenalty[i] = lNames[i] + " (" + lPenalties[i] + ")";
        }
        return lNamesWithPenalty;
    }

    public static string[] GetTargetNames()
    {
        return new string[] { "None", "Eye", "Skull", "Face", "Neck", "Torso", "Vitals", "Groin", "Right Arm", "Right Hand", "Left Arm", "Left Hand", "Right Leg", "Right Foot", "Left Leg", "Left Foot" };
    }

    public static int[] GetTargetPenalties()
    {
        return new int[] { 0, -9, -7, -5, -5, 0, -3, -3, -2, -4, -2, -4, -2, -4, -2, -4 };
    }

}
