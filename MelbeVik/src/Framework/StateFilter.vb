Option Strict On
Option Explicit On
Option Infer Off


Namespace Framework

  ''' <summary>
  ''' A filter for state-based filtering of types.
  ''' </summary>
  <Serializable()> _
  Public Class StateFilter

#Region " Fields "

    ''' <summary>
    ''' Both arrays become empty, so IsIncluded returns True for any input, including Nothing.
    ''' </summary>
    Public Shared ReadOnly Empty As StateFilter = New StateFilter(Nothing, Nothing)

    ''' <summary>
    ''' Constructors clone their input, so no filter ever holds this shared array itself.
    ''' </summary>
    Public Shared ReadOnly EmptyStates() As Guid = New Guid() {}
    Private mIncludedStates() As Guid
    Private mExcludedStates() As Guid

#End Region ' Fields

#Region " Constructors "

    ''' <summary>
    ''' Initializes a new instance of <see cref="StateFilter"/>.
    ''' </summary>
    ''' <param name="includedState">The value to use for the <see cref="IncludedStates"/> property.</param>
    Public Sub New(ByVal includedState As Guid)
      ' A single included state with no exclusions.
      MyClass.New(New Guid() {includedState}, EmptyStates)
    End Sub

    ''' <summary>
    ''' Initializes a new instance of <see cref="StateFilter"/>.
    ''' </summary>
    ''' <param name="includedStates">The value to use for the <see cref="IncludedStates"/> property.</param>
    ''' <param name="excludedStates">The value to use for the <see cref="ExcludedStates"/> property.</param>
    Public Sub New(ByVal includedStates() As Guid, ByVal excludedStates() As Guid)
      MyBase.New()
      ' Nothing is treated the same as an empty list.
      If includedStates Is Nothing Then includedStates = New Guid() {}
      If excludedStates Is Nothing Then excludedStates = New Guid() {}

      ' Copies are kept, so later edits to the caller's arrays do not change the filter.
      mIncludedStates = CType(includedStates.Clone(), Guid())
      mExcludedStates = CType(excludedStates.Clone(), Guid())
    End Sub

#End Region ' Constructors

#Region " Properties "

    ''' <summary>
    ''' The state values that are included in the filter.
    ''' </summary>
    ''' <value>The state values that are included in the filter.</value>
    Public ReadOnly Property IncludedStates() As Guid()
      Get
        ' Returns a copy; changing the result does not change the filter.
        Return CType(mIncludedStates.Clone(), Guid())
      End Get
    End Property

    ''' <summary>
    ''' The state values that are excluded by the filter.
    ''' </summary>
    ''' <value>The state values that are excluded by the filter.</value>
    Public ReadOnly Property ExcludedStates() As Guid()
      Get
        Return CType(mExcludedStates.Clone(), Guid())
      End Get
    End Property

#End Region ' Properties

#Region " Methods "

    ''' <summary>
    ''' Exclusion always wins over inclusion. When included states are given, at least one must
    ''' match. state may be Nothing only when the filter has no states at all; otherwise the loops
    ''' throw. Example: states {A, B}, included {A}, excluded {B} gives False. With included {A}
    ''' only, an empty state array gives False.
    ''' </summary>
    Public Function IsIncluded(ByVal state() As Guid) As Boolean
      'If no included states are specified, check if there are excluded states.
      If mIncludedStates.Length = 0 Then
        'If no included states and no excluded states are specified, then include the member.
        If mExcludedStates.Length = 0 Then
          Return True
        End If

        'If no included states are specified, but excluded states are specified
        'then check if any of the member's states are also excluded. 
        For Each includedState As Guid In state
          For Each excludedState As Guid In mExcludedStates
            If includedState = excludedState Then
              'If the state is excluded, then exclude the member.
              Return False
            End If
          Next
        Next
        'If none of the member's states were excluded, 
        'then include the member.
        Return True
      End If

      'If excluded states are not specified, 
      'then only check if any of the members included states are in the filter.
      If mExcludedStates.Length = 0 Then
        For Each includedState As Guid In state
          For Each filterState As Guid In mIncludedStates
            If includedState = filterState Then
              'If the state is in the filter, then include the member.
              Return True
            End If
          Next
        Next
        'If none of the member's states were included, 
        'then exclude the member.
        Return False
      End If


      'If both included and excluded states are specified, 
      'then exclude the member if any of its states are also specified as excluded. 
      'Only include the member if it has at least one matching state in the filter.
      Dim includedByState As Boolean = False
      ' Every state must be scanned, because a later state may be excluded even after an earlier
      ' one matched.
      For Each includedState As Guid In state
        For Each excludedState As Guid In mExcludedStates
          If includedState = excludedState Then
            'If the state is in the filter, then exclude the member.
            Return False
          End If
        Next
        For Each filterState As Guid In mIncludedStates
          If includedState = filterState Then
            'If the state is in the filter, then make note of it.
            'Most programs use very few filter states and return after
            'the first match. Therefore, we must check that none of
            'the other states are known to be excluded before returning
            'a successfully included state.
            includedByState = True
          End If
        Next
      Next
      'Return true if at least one state matched.
      Return includedByState
    End Function

#End Region ' Methods

  End Class

End Namespace
