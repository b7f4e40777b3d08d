/*
 * Writes three labelled lines to the console, each joining a list from Data with commas: damage
 * types, range bands and targets with penalties.
 */
using System;

// Prints the lists that Data holds.
static class Program
{
    static void Main()
    {
        Console.WriteLine("Damage types: " + string.Join(", ", Data.GetDamageTypes()));
        Console.WriteLine("Range bands: " + string.Join(", ", Data.GetRangeNames()));
        Console.WriteLine("Targets: " + string.Join(", ", Data.GetTargetNamesWithPenalty()));
    }
}
