/*
 * Checks the rule engine end to end with xUnit: parsing, calculation in scopes, dependent
 * recalculation, paths across nested scopes, late binding, the function libraries, error values
 * and refused rules. Tests that need an engine build a fresh one through NewEngine, so no slot,
 * scope or added function carries over between tests. Slot tests assert in the order they assign
 * values and rules, because each step reads the state the step before it left.
 */
using System;
using System.Data;
using System.Globalization;
using System.Linq;
using Titan.Rules.Common;
using Titan.Rules.Execution;
using Titan.Rules.ObjectModel;
using Xunit;

/// <summary>
/// Kept out of NewEngine's libraries, so Twice stays unknown until the late-binding test adds this
/// type.
/// </summary>
public static class LateFunctions
{
    public static double Twice(double value) { return value * 2; }
}

public class EngineTests
{
    /// <summary>
    /// Used with ExpressionParser directly; en-US reads a comma as the argument separator and a
    /// point as the decimal mark.
    /// </summary>
    static readonly CultureInfo En = CultureInfo.GetCultureInfo("en-US");

    // Built as CalculationEngine builds it: a fixed culture and the four libraries.
    static ExecutionEngine NewEngine(string culture = "en-US")
    {
        var engine = new ExecutionEngine(CultureInfo.GetCultureInfo(culture));
        engine.AddFunctions(typeof(DateFunctions));
        engine.AddFunctions(typeof(LogicalFunctions));
        engine.AddFunctions(typeof(MathFunctions));
        engine.AddFunctions(typeof(StringFunctions));
        return engine;
    }

    /// <summary>
    /// Slots that need a rule are made with Slots.Add instead, because setting Value replaces a
    /// rule.
    /// </summary>
    static Slot Add(Scope scope, string name, object value)
    {
        var slot = scope.Slots.Add(name);
        slot.Value = value;
        return slot;
    }

    [Fact]
    public void ParseGivesTreeWithReferencesAndCalls()
    {
        // The leading ! makes !Sub!X a global reference with the path Sub, X; references keep
        // their source order.
        var tree = ExpressionParser.Parse("IF(Width>2,!Sub!X,Twice(1))", En);
        Assert.Empty(tree.Errors);
        Assert.IsType<IfOperation>(tree.Root);
        Assert.Equal(new[] { "Width", "Sub!X" }, tree.References.Select(r => string.Join("!", r.Path)));
        Assert.True(tree.References[1].IsGlobal);
        Assert.Equal("Twice", tree.FunctionCalls.Single().Name);
        // Printing with the same culture gives back the source text, and explicit parentheses
        // survive.
        Assert.Equal("IF(Width>2,!Sub!X,Twice(1))", tree.Root.ToString(En));
        Assert.Equal("2^(3^2)", ExpressionParser.Parse("2^(3^2)", En).Root.ToString(En));
    }

    [Fact]
    public void CalculateInScope()
    {
        var g = NewEngine().GlobalScope;
        Add(g, "Width", 2.0);
        Assert.Equal(8.0, g.Calculate("Width*(1+3)"));
        // & joins text: Upper gives AB and Width prints as 2.
        Assert.True(g.TryCalculate("Upper(\"ab\")&Width", out var text));
        Assert.Equal("AB2", text);
        Assert.Equal(string.Empty, g.Calculate(""));
    }

    [Fact]
    public void SlotsRecalculateDependentsAndQueueWhileSuppressed()
    {
        var engine = NewEngine();
        var g = engine.GlobalScope;
        var a = Add(g, "A", 1.0);
        var b = g.Slots.Add("B");
        var c = g.Slots.Add("C");
        var d = g.Slots.Add("D");
        b.Rule = "A*2";
        c.Rule = "B+1";
        d.Rule = "B+C";       // needs B and C both recalculated first
        var seen = new System.Collections.Generic.List<object>();
        d.ValueChanged += (s, e) => seen.Add(e.NewValue);

        // B = 4, C = 5, D = 4 + 5 = 9, and D reports one change, not one per changed input.
        a.Value = 2;
        Assert.Equal(9.0, d.Value);
        Assert.Equal(new object[] { 9.0 }, seen);

        // While updates are suppressed, dependents keep their old values and raise no event until
        // ResumeUpdate.
        engine.SuppressUpdate();
        a.Value = 3.0;
        Assert.Equal(9.0, d.Value);
        Assert.Single(seen);
        // Resuming recalculates once: B = 6, C = 7, D = 13.
        engine.ResumeUpdate();
        Assert.Equal(13.0, d.Value);
        Assert.Equal(new object[] { 9.0, 13.0 }, seen);

        b.Value = "x";          // a value replaces the rule
        Assert.Null(b.Rule);
        // x cannot convert to a number, so C holds ConvertFailed as its value instead of throwing.
        Assert.Equal(ErrorType.ConvertFailed, c.Value);
    }

    [Fact]
    public void ScopesAndPaths()
    {
        var g = NewEngine().GlobalScope;
        var sub = g.Scopes.Add("Sub");
        Add(g, "Width", 2.0);
        Add(sub, "X", 5.0);
        Add(sub, "Width", 9.0);
        // Unqualified names look in the calculating scope first, so 5 + 9 = 14, while !Width reads
        // the global 2.
        Assert.Equal(14.0, sub.Calculate("X+Width"));
        Assert.Equal(7.0, sub.Calculate("X+!Width"));
        Assert.Equal(7.0, g.Calculate("Sub!X+!Width"));
        var inner = g.Scopes.Add("Inner");
        // Reparenting and renaming scopes change the paths of the slots below them; paths start at
        // Global.
        sub.Parent = inner;
        Assert.Equal(new[] { "Global", "Inner", "Sub", "X" }, sub.Slots["X"].GetPath());
        Assert.Equal(5.0, g.Calculate("Inner!Sub!X"));
        inner.Name = "Outer";
        Assert.Equal(new[] { "Global", "Outer", "Sub", "X" }, sub.Slots["X"].GetPath());
        Assert.Throws<InvalidOperationException>(() => sub.Scopes.Add(sub));
    }

    [Fact]
    public void DependentsAreTrackedAndReleased()
    {
        var engine = NewEngine();
        var g = engine.GlobalScope;
        var x = Add(g.Scopes.Add("Sub"), "X", 1.0);
        var y = g.Slots.Add("Y");
        y.Rule = "Sub!X+1";
        Assert.Same(y, x.Dependents.Single().Owner);
        Assert.Contains("Sub!X: Y", engine.DumpDependenciesToString());
        // Setting a value drops Y's rule, and its dependency entry on X goes with it.
        y.Value = 0.0;
        Assert.Empty(x.Dependents);
    }

    [Fact]
    public void CircularReferenceIsRefusedAndLeavesSlotsAsTheyWere()
    {
        var g = NewEngine().GlobalScope;
        var a = Add(g, "A", 1.0);
        var b = g.Slots.Add("B");
        b.Rule = "A+1";
        // B reads A, so A reading B would close a loop and is refused, as is a self-reference.
        Assert.Throws<CircularReferenceException>(() => a.Rule = "B*2");
        Assert.Throws<CircularReferenceException>(() => b.Rule = "B");
        // The refusals change nothing: B keeps its rule and still follows A (5 + 1 = 6), with one
        // dependent on A.
        Assert.Equal("A+1", b.Rule);
        a.Value = 5.0;
        Assert.Equal(6.0, b.Value);
        Assert.Single(a.Dependents);
    }

    [Fact]
    public void LateBindingOfNamesAndFunctions()
    {
        var engine = NewEngine();
        var g = engine.GlobalScope;
        var a = g.Slots.Add("A");
        a.Rule = "Twice(N)";
        // With both N and Twice missing, the reference error is the one A holds.
        Assert.Equal(ErrorType.UnrecognizedReference, a.Value);
        var n = Add(g, "M", 3.0);
        // Renaming M to N binds the waiting reference; only the function is missing now.
        n.Name = "N";
        Assert.Equal(ErrorType.UnrecognizedFunction, a.Value);
        // Registering Twice later recalculates A: Twice(3) = 6.
        engine.AddFunctions(typeof(LateFunctions));
        Assert.Equal(6.0, a.Value);
        n.Name = "Gone";
        Assert.Equal(ErrorType.UnrecognizedReference, a.Value);
    }

    [Fact]
    public void SlotPutBackIntoItsScopeIsFoundAgain()
    {
        var g = NewEngine().GlobalScope;
        var mv = Add(g, "Mv", 1.0);
        var mr = g.Slots.Add("Mr");
        mr.Rule = "Mv+1";
        // Removing the slot leaves Mr with an error value; adding the same object back rebinds it.
        g.Slots.Remove(mv);
        Assert.Equal(ErrorType.UnrecognizedReference, mr.Value);
        g.Slots.Add(mv);
        Assert.Equal(2.0, mr.Value);
    }

    /// <summary>
    /// # ?/8 fixes the denominator (2.5 gives 2 4/8), ?/? without # gives an improper fraction
    /// (11/4), a zero whole part is left out, and values above 2^31 keep all their digits.
    /// </summary>
    [Theory]
    [InlineData("Text(1234.5,\"#,##0.00\")", "1,234.50")]
    [InlineData("Text(1234.567,\"#,##0.0\")", "1,234.6")]
    [InlineData("Text(-1234.5,\"#,##0.00\")", "-1,234.50")]
    [InlineData("Text(3000000000.25,\"#,##0.00\")", "3,000,000,000.25")]
    [InlineData("Text(2.75,\"# ?/?\")", "2 3/4")]
    [InlineData("Text(1.07,\"# ?/???\")", "1 7/100")]
    [InlineData("Text(0.0000000005,\"# ?/??????????\")", "1/2000000000")]
    [InlineData("Text(2.5,\"# ?/8\")", "2 4/8")]
    [InlineData("Text(2.75,\"?/?\")", "11/4")]
    [InlineData("Text(1/9,\"?/?\")", "1/9")]
    [InlineData("Text(\"2020-01-02 13:04:05\",\"mm:ss\")", "04:05")]
    [InlineData("Text(\"2020-01-02 13:04:05\",\"h a/p\")", "1 P")]
    public void TextKeepsTheWholePartOfNumberFormats(string rule, string expected)
    {
        Assert.Equal(expected, NewEngine().GlobalScope.Calculate(rule));
    }

    /// <summary>
    /// Mod follows the divisor's sign; ANDALSO(FALSE,…) and ORELSE(TRUE,…) ignore the unknown Nope,
    /// while ISERROR turns it into true even inside a sum; DateValue of 2020-01-02 is serial 43832.
    /// </summary>
    [Theory]
    [InlineData("Sum(1,2,3)", 6.0)]
    [InlineData("Round(2.345,2)", 2.35)]
    [InlineData("Trunc(2.567,2)", 2.56)]
    [InlineData("Ceiling(1.1,0.1)", 1.1)]
    [InlineData("Floor(0.3,0.1)", 0.3)]
    [InlineData("Trunc(3000000000)", 3000000000.0)]
    [InlineData("IsOdd(3000000001)", true)]
    [InlineData("IsValidFileNameResult(\"*.exe\")", true)]
    [InlineData("Mod(-3,2)", 1.0)]
    [InlineData("Mod(3,-2)", -1.0)]
    [InlineData("Asind(0.5)", 30.0)]
    [InlineData("Acosd(0.5)", 60.0)]
    [InlineData("Atand(1)", 45.0)]
    [InlineData("Cosd(60.9)", 0.48633538042)]
    [InlineData("Tand(90.5)", -114.588650129)]
    [InlineData("Mid(\"abcdef\",2,3)", "bcd")]
    [InlineData("And(TRUE,Not(FALSE))", true)]
    [InlineData("DateValue(\"2020-01-02\")", 43832.0)]
    [InlineData("IF(1>2,\"a\",\"b\")", "b")]
    [InlineData("ANDALSO(FALSE,Nope)", false)]
    [InlineData("ORELSE(TRUE,Nope)", true)]
    [InlineData("ISERROR(Nope)", true)]
    [InlineData("ISERROR(Nope+ISERROR(1))", true)]
    [InlineData("NUMBER(\"2.5\")+VALUE(\"1\")", 3.5)]
    [InlineData("STRING(1.5)&BOOLEAN(1)", "1.5TRUE")]
    [InlineData("DATETIME(43832)=DATETIME(\"2020-01-02\")", true)]
    public void Functions(string rule, object expected)
    {
        var result = NewEngine().GlobalScope.Calculate(rule);
        // Doubles are compared to 8 decimal places; other results must also match in type, so true
        // is not 1.
        if (expected is double d) Assert.Equal(d, (double)result, 8);
        else Assert.Equal(expected, result);
    }

    [Theory]
    [InlineData(1, 2)]
    [InlineData(-2, -1)]
    public void RandBetweenGivesBothBounds(double bottom, double top)
    {
        // 200 draws must give exactly both bounds, so results are whole numbers and both ends can
        // be reached.
        var seen = Enumerable.Range(0, 200).Select(i => MathFunctions.RandBetween(bottom, top)).Distinct().OrderBy(v => v);
        Assert.Equal(new[] { bottom, top }, seen);
    }

    [Fact]
    public void TableFunctionsLookUpManagedTables()
    {
        var table = new DataTable();
        table.Columns.Add("Size", typeof(double));
        table.Columns.Add("Name", typeof(string));
        table.Columns.Add("Count", typeof(int));
        table.Rows.Add(1.0, "small", 3);
        table.Rows.Add(2.0, "large", 5);
        var manager = new TableManager();
        // The table is registered as Sizes and looked up as sizes, so table names match without
        // regard to case.
        manager.AddTable("Sizes", table);
        var engine = NewEngine();
        engine.AddFunctions(new TableFunctions(manager));
        Assert.Equal("large", engine.GlobalScope.Calculate("VLookup(2,\"sizes\",2,FALSE)"));
        // The names in column 2 have five letters, so the six-character pattern counts none; only
        // Count 5 exceeds 4.
        Assert.Equal(0.0, engine.GlobalScope.Calculate("DCount(\"sizes\",2,\"??????\")"));
        Assert.Equal(1.0, engine.GlobalScope.Calculate("DCount(\"sizes\",3,\">4\")"));
    }

    // The error values CalculationEngine shows as [NAME], [FUNCTION], [ARGUMENTS], [ERROR]
    [Theory]
    [InlineData("Nope*2", ErrorType.InvalidName)]
    [InlineData("Nope(1)", ErrorType.InvalidFunctionName)]
    [InlineData("Mod(1,0)", ErrorType.BadFunctionArguments)]
    [InlineData("Choose(3,1)", ErrorType.BadFunctionArguments)]
    [InlineData("\"a\"*2", ErrorType.ConvertFailed)]
    public void ErrorValues(string rule, ErrorType expected)
    {
        // Calculate reports an unknown name as InvalidName, while a slot rule shows
        // UnrecognizedReference; bad library arguments give an error value, not an exception.
        Assert.Equal(expected, NewEngine().GlobalScope.Calculate(rule));
    }

    /// <summary>
    /// Wrong argument counts for IF, ANDALSO, ORELSE, the conversions and ISERROR are parse errors,
    /// unlike bad library arguments.
    /// </summary>
    [Theory]
    [InlineData("1+")]
    [InlineData("(1")]
    [InlineData("1 2")]
    [InlineData("\"abc")]
    [InlineData("A!")]
    [InlineData("!")]
    [InlineData("1+!")]
    [InlineData("-!")]
    [InlineData("!1")]
    [InlineData("IF(1)")]
    [InlineData("ANDALSO(TRUE)")]
    [InlineData("ORELSE(TRUE,TRUE,TRUE)")]
    [InlineData("NUMBER(1,2)")]
    [InlineData("VALUE()")]
    [InlineData("STRING(1,2)")]
    [InlineData("BOOLEAN()")]
    [InlineData("DATETIME(1,2)")]
    [InlineData("ISERROR(1,2)")]
    public void ParseErrorsAreRecordedAndRefused(string rule)
    {
        Assert.NotEmpty(ExpressionParser.Parse(rule, En).Errors);
        var g = NewEngine().GlobalScope;
        // Parse errors are thrown as InvalidRuleException, both by Calculate and by setting Rule.
        Assert.Throws<InvalidRuleException>(() => g.Calculate(rule));
        Assert.Throws<InvalidRuleException>(() => g.Slots.Add("S").Rule = rule);
    }

    [Fact]
    public void CultureDecidesDecimalAndListSeparators()
    {
        var g = NewEngine("de-DE").GlobalScope;
        // In de-DE a comma marks decimals and ; separates arguments, so 1,5 + 2,5 = 4 and
        // STRING(1,5) gets one argument.
        Assert.Equal(4.0, g.Calculate("Sum(1,5;2,5)"));
        Assert.Equal("1,5", g.Calculate("STRING(1,5)"));
    }
}
