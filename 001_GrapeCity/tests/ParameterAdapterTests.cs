/*
 * Checks how ParameterAdapter turns a report Parameter's string into a typed Value and writes
 * edits back in the form of the default. A Boolean default of "1" reads as true, and false is
 * written as "0". A quoted string default is read unquoted and written quoted. A date that fails
 * to parse sets ValidationFailed and leaves the parameter unchanged.
 */
using System;
using GrapeCity.ActiveReports.SectionReportModel;
using GrapeCity.ActiveReports.Viewer.Win.Rdf;
using GrapeCity.Viewer.Common.Model;
using Xunit;

public class ParameterAdapterTests
{
    [Fact]
    public void BooleanIsWrittenBackInTheFormOfItsDefault()
    {
        var parameter = new Parameter { Type = Parameter.DataType.Boolean, DefaultValue = "1" };
        var adapter = new ParameterAdapter(parameter);
        Assert.Equal(true, adapter.Value);

        adapter.Value = "false";

        Assert.Equal("0", parameter.Value);
    }

    [Fact]
    public void StringKeepsTheQuoteOfItsDefault()
    {
        var parameter = new Parameter { Type = Parameter.DataType.String, DefaultValue = " 'abc' " };
        var adapter = new ParameterAdapter(parameter);
        // The spaces and single quotes around " 'abc' " are stripped when the value is read.
        Assert.Equal("abc", adapter.Value);

        adapter.Value = "xyz";

        // Because the default was quoted, the written value gets quotes too.
        Assert.Equal("'xyz'", parameter.Value);
    }

    [Fact]
    public void InvalidDateIsKeptAndFlagged()
    {
        var parameter = new Parameter { Type = Parameter.DataType.DateTime, DefaultValue = "2024-04-01" };
        var adapter = new ParameterAdapter(parameter);
        Assert.Equal(new DateTime(2024, 4, 1), adapter.Value);

        adapter.Value = "not a date";

        Assert.Equal(ErrorState.ValidationFailed, adapter.State);
        Assert.Equal("not a date", adapter.Value);
        // The adapter still shows the rejected text, while the parameter keeps the last good date
        // in DateTime.ToString form.
        Assert.Equal(new DateTime(2024, 4, 1).ToString(), parameter.Value);
    }
}
