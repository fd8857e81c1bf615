Option Explicit On
Imports System
Imports System.IO

''' <summary>
''' Engine holds at most one open Group at a time and closes it on Dispose. It derives from
''' MarshalByRefObject so callers in another application domain can use it by reference.
''' </summary>
Public Class Engine
    Inherits MarshalByRefObject
    Implements IDisposable

    Private mGroup As Group
    Private mCalculationEngine As New CalculationEngine


    '*****************************************************
    'Name:              Group                       GET
    '
    'Abstract:          Current Group object used
    '*****************************************************
    Public ReadOnly Property Group() As Group
        Get
            Group = mGroup
        End Get
    End Property

    '*****************************************************
    'Name:              CreateGroup                 Method
    '
    'Abstract:          Creates a group object from the current engine

    '*****************************************************
    Public Sub CreateGroup(ByVal path As String)
        ' An open group is closed before it is replaced, so its connection is never left open
        ' without an owner.
        If Not mGroup Is Nothing Then
            CloseGroup()
        End If
        mGroup = [Group].Create(Me, path)
    End Sub
    '*****************************************************
    'Name:              OpenGroup                   Method
    '
    'Abstract:          Opens a group object from the current engine
    '*****************************************************
    Public Sub OpenGroup(ByVal path As String)
        If Not mGroup Is Nothing Then
            CloseGroup()
        End If
        mGroup = [Group].Open(Me, path)
    End Sub

    '*****************************************************
    'Name:              CloseGroup                  Method
    '
    'Abstract:          Closes a group
    '*****************************************************
    Public Sub CloseGroup()
        If Not mGroup Is Nothing Then
            mGroup.Close()
            mGroup = Nothing
        End If
    End Sub

    Public Function GetSpecificationValues(ByVal projectName As String, ByVal invalidFormulaString As String) As SpecificationDataCollection
        Return Specification.GetSpecificationValues(Me, projectName, invalidFormulaString)
    End Function

    '*****************************************************
    'Name:              CalculationEngine           GET
    '
    'Abstract:          Gets an instance of the Calculation Engine.
    '                   This allows the GUI to check the
    '                   accuracy of formulas.
    '*****************************************************
    Public ReadOnly Property CalculationEngine() As CalculationEngine
        Get
            Return mCalculationEngine
        End Get
    End Property

    ''' <summary>
    ''' Returning Nothing gives the remoting lease no expiry, so a remote proxy keeps working
    ''' however long it sits idle.
    ''' </summary>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' Dispose is reachable only through IDisposable. It closes the current group and does nothing
    ''' if none is open.
    ''' </summary>
    Private Sub Dispose() Implements IDisposable.Dispose
        CloseGroup()
    End Sub
End Class
