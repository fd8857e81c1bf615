Option Strict Off
Imports Titan.Rules.Common
Imports Titan.Rules.Execution
Imports Titan.Rules.Parsing
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Globalization
Imports System.Runtime.Remoting
''' <summary>
''' Evaluates spreadsheet-style formulas over named slots. The engine and slot table are created
''' lazily on first use.
''' </summary>
Public Class CalculationEngine
    Inherits MarshalByRefObject
    'Inherits of System.MarshalByRefObject makes this a Remoting Object.

    Private mEngine As ExecutionEngine
    Private mSlotsByName As Dictionary(Of String, Slot)
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The next call builds a fresh engine, so every previously set name and rule is forgotten.
    ''' </summary>
    Public Sub Clear()
        mEngine = Nothing
        mSlotsByName = Nothing
    End Sub
    Public Sub SetValue(ByVal name As String, ByVal value As String, ByVal numbersMustRoundTrip As Boolean)
        Dim slot As Slot = GetSlot(name, True)
        slot.Value = ValueHelper.GetValueWithRealType(value, numbersMustRoundTrip)
    End Sub
    ''' <summary>
    ''' A leading "=" marks a formula, stored without it: "=Width*2" becomes rule "Width*2". Any
    ''' other text, including Nothing, is stored as a literal value.
    ''' </summary>
    Public Function SetRule(ByVal name As String, ByVal rule As String) As Boolean
        Dim slot As Slot = GetSlot(name, True)
        If rule IsNot Nothing AndAlso rule.StartsWith("="c) Then
            slot.Rule = rule.Substring(1)
        Else
            slot.Value = rule
        End If
    End Function
    Public Function Calculate(ByVal rule As String, ByRef resultOK As Boolean, ByVal invalidFormulaString As String) As String
        Dim engine As ExecutionEngine = GetEngine()
        ' For Nothing or non-formula text, resultOK is left at whatever the caller passed in.
        If rule Is Nothing Then
            Return Nothing
        End If
        If rule.StartsWith("="c) Then
            rule = rule.Substring(1)
        Else
            Return rule
        End If
        Try
            Dim result As Object = engine.GlobalScope.Calculate(rule)
            ' Formula errors come back as ErrorType values rather than exceptions.
            ' DivideByZero and BadValueType both map to "[VALUE]", so callers cannot tell them
            ' apart.
            If TypeOf result Is ErrorType Then
                resultOK = False
                Select Case CType(result, Titan.Rules.Execution.ErrorType)
                    Case Titan.Rules.Execution.ErrorType.BadFunctionArguments
                        Return "[ARGUMENTS]"
                    Case Titan.Rules.Execution.ErrorType.BadValueType
                        Return "[VALUE]"
                    Case Titan.Rules.Execution.ErrorType.DivideByZero
                        Return "[VALUE]"
                    Case Titan.Rules.Execution.ErrorType.InvalidFunctionName
                        Return "[FUNCTION]"
                    Case Titan.Rules.Execution.ErrorType.InvalidName
                        Return "[NAME]"
                    Case Else
                        Return "[ERROR]"
                End Select
            End If

            ' An empty result counts as success.
            If result Is Nothing Then
                resultOK = True
                Return String.Empty
            End If
            resultOK = True

            Return CType(result, String)

        Catch ex As Exception
            ' Any thrown exception, such as a parse failure, yields the caller's
            ' invalidFormulaString.
            resultOK = False
            Return invalidFormulaString
        End Try
    End Function
    Private Function GetSlot(ByVal name As String, ByVal create As Boolean) As Slot
        ' This must run before the dictionary is touched, because GetEngine creates
        ' mSlotsByName.
        Dim engine As ExecutionEngine = GetEngine()
        Dim slot As Slot = Nothing
        If mSlotsByName.TryGetValue(name, slot) Then
            Return slot
        ElseIf create Then
            ' The engine scope and the name cache are updated together so they never disagree.
            slot = engine.GlobalScope.Slots.Add(name)
            mSlotsByName.Add(name, slot)
            Return slot
        Else

            Return Nothing
        End If
    End Function
    Private Function GetEngine() As ExecutionEngine
        If mEngine Is Nothing Then
            ' A fixed en-US culture keeps "." as the decimal separator whatever the Windows
            ' locale, so "=1.5*2" parses the same everywhere.
            Dim engineCulture = New CultureInfo("en-US") 'Unless means something else this will be the Dec point for Titan.

            mEngine = New ExecutionEngine(engineCulture)

            ' Formulas can call only functions from these four libraries.
            mEngine.AddFunctions(GetType(Titan.Rules.Common.DateFunctions))
            mEngine.AddFunctions(GetType(Titan.Rules.Common.LogicalFunctions))
            mEngine.AddFunctions(GetType(Titan.Rules.Common.MathFunctions))
            mEngine.AddFunctions(GetType(Titan.Rules.Common.StringFunctions))

            ' Names are case-insensitive: "Width" and "WIDTH" share one slot.
            mSlotsByName = New Dictionary(Of String, Slot)(StringComparer.OrdinalIgnoreCase)
        End If
        Return mEngine
    End Function
    ''' <summary>
    ''' Obtains a lifetime service object to control the lifetime policy for this instance.
    ''' </summary>
    ''' <returns>
    ''' Nothing, so that the lifetime of this instance never expires.
    ''' </returns>
    ''' <remarks>
    ''' This ensures that the object created in the remote assembly does not evaporate. Without this an error may
    ''' occur on the client, as it can no longer find the remote object as it has not been called after a certain time
    ''' (usually 5 minutes). By overriding this method, and returning nothing, we ensure that no timeout will ever occur,
    ''' and the client will not disconnect from the remote object.
    ''' </remarks>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class
