Imports System.ComponentModel

''' <summary>
''' One input of a project: its name, owning assembly, order, required flag, numeric range and step,
''' pick list, and current and default values. AssemblyName and InputName are set only by the
''' constructor; everything else can be changed. InitializeLifetimeService returns Nothing, so a
''' remote reference has no lease timeout.
''' </summary>
Public Class XpressInput
  Inherits MarshalByRefObject
#Region " Delclarations of Input values "
  Private MyAssemblyName As String
  Private MyInputName As String
  ''' <summary>
  ''' Stored as Int64, while the constructor takes an Integer that widens into it.
  ''' </summary>
  Private MyOrder As Int64
  Private MyRequired As String
  Private MyMinimumValue As Double
  Private MyMaximumValue As Double
  Private MyIncrement As Double
  Private MyListData As String
  Private MyCurrentValue As String
  Private MyDefaultValue As String
  Private MyInputType As XpressInputTypes
#End Region
#Region " Write Access Properties "
  ''' <summary>
  ''' Get or Set the Type of QuadeFen input this XpressdInput represesents.
  ''' </summary>
  Public Property InputType() As XpressInputTypes
    Get
      Return MyInputType
    End Get
    Set(ByVal value As XpressInputTypes)
      MyInputType = value
    End Set
  End Property
  ''' <summary>
  ''' Get or Set the Order value
  ''' </summary>
  Public Property Order() As Int64
    Get
      ' Assigning to the property name inside Get sets the value that Get returns.
      Order = MyOrder
    End Get
    Set(ByVal value As Int64)
      MyOrder = value
    End Set
  End Property
  ''' <summary>
  ''' Get or Set the value either Required or Optional
  ''' </summary>
  Public Property Required() As String
    Get
      Required = MyRequired
    End Get
    Set(ByVal value As String)
      MyRequired = value
    End Set
  End Property
  ''' <summary>
  ''' Get or Set the minimum value of a numeric input
  ''' </summary>
  Public Property MinimumValue() As Double
    Get
      MinimumValue = MyMinimumValue
    End Get
    Set(ByVal value As Double)
      MyMinimumValue = value
    End Set
  End Property
  ''' <summary>
  ''' Get or Set the maximum value of a numeric input
  ''' </summary>
  Public Property MaximumValue() As Double
    Get
      MaximumValue = MyMaximumValue
    End Get
    Set(ByVal value As Double)
      MyMaximumValue = value
    End Set
  End Property
  ''' <summary>
  ''' Get or Set the increment value of a numerical input
  ''' </summary>
  Public Property Increment() As Double
    Get
      Increment = MyIncrement
    End Get
    Set(ByVal value As Double)
      MyIncrement = value
    End Set
  End Property
  ''' <summary>
  ''' Get or Set the list data values for a pick list type input.
  ''' </summary>
  Public Property ListData() As String
    Get
      ListData = MyListData
    End Get
    Set(ByVal value As String)
      MyListData = value
    End Set
  End Property
  ''' <summary>
  ''' Get or Set The value that will be used if no other value is provided to the input.
  ''' </summary>
  ''' <remarks>Currently the defualt value cannot be set and can only be retrieved from the Drivework model</remarks>
  Public Property CurrentValue() As String
    Get
      CurrentValue = MyCurrentValue
    End Get
    Set(ByVal value As String)
      MyCurrentValue = value
    End Set
  End Property
  ''' <summary>
  ''' Get or Set a string that represents what the default value should be
  ''' </summary>
  ''' <remarks>Must match up with the available data in ValuedData</remarks>
  Public Property DefaultValue() As String
    Get
      DefaultValue = MyDefaultValue
    End Get
    Set(ByVal value As String)
      MyDefaultValue = value
    End Set
  End Property
#End Region
#Region " Read only Properties"
  ''' <summary>
  ''' Get the Assembly Name of this XpressInput
  ''' </summary>
  Public ReadOnly Property AssemblyName() As String
    Get
      Return MyAssemblyName
    End Get
  End Property
  ''' <summary>
  ''' Get the QuadeFen InputName for this XpressInput
  ''' </summary>
  Public ReadOnly Property InputName() As String
    Get
      Return MyInputName
    End Get
  End Property

#End Region
  ''' <summary>
  ''' Constructor that represents a represnetation of an Xpress Input
  ''' </summary>
  ''' <param name="AssemblyName">Name of the part owner of this input</param>
  ''' <param name="InputName">Name of this input</param>
  ''' <param name="Order">Order or appearance number of this input</param>
  Public Sub New(ByVal AssemblyName As String, ByVal InputName As String, ByVal Order As Integer)
    MyAssemblyName = AssemblyName
    MyInputName = InputName
    MyOrder = Order
  End Sub
  ''' <summary>
  ''' Nothing means an infinite lease, so a remoted input stays alive while referenced.
  ''' </summary>
  <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Overrides Function InitializeLifetimeService() As [Object]
    Return Nothing
  End Function
End Class
