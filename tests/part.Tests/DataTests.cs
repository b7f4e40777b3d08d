/*
 * Checks the text Data builds for range bands and targets, each shown as a name followed by its
 * penalty in parentheses.
 */
using Xunit;

public class DataTests
{
    [Fact]
    public void RangeBandNames()
    {
        string[] names = Data.GetRangeNames();
        Assert.Equal(31, names.Length);
        Assert.Equal("2 (0)", names[0]);
        Assert.Equal("10 (-4)", names[4]);
        Assert.Equal("200000 (-30)", names[30]);
    }

    [Fact]
    public void TargetNamesWithPenalty()
    {
        string[] names = Data.GetTargetNamesWithPenalty();
        // The penalty-tagged list must have exactly one entry per plain target name.
        Assert.Equal(Data.GetTargetNames().Length, names.Length);
        Assert.Equal("None (0)", names[0]);
        Assert.Equal("Eye (-9)", names[1]);
        Assert.Equal("Left Foot (-4)", names[15]);
    }
}
