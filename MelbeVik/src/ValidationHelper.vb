Option Strict On
Option Explicit On

Imports System.Text.RegularExpressions

Imports MelbeVik.Framework

#Region "Enums"


''' <summary>
''' Types of input control used by the user to capture input
''' </summary>
''' <remarks></remarks>
Public Enum XpressInputTypes
  ''' <summary>
  ''' Values are explicit and skip 1 and 5, so renumbering changes any integer already compared or
  ''' saved.
  ''' </summary>
  Text_Box = 0
  Drop_Down = 2
  Spin_Button = 3
  Check_Box = 4
  Numeric_Text_Box = 6
End Enum

''' <summary>
''' Types of output from Quadefen Xpress
''' </summary>
''' <remarks></remarks>
Public Enum XpressOutputTypes
  None = 0
  File_Name = 1
  Configuration = 4
  Dimension = 5
  Feature = 7
  Custom_Property = 8
End Enum

''' <summary>
''' Valid is 0, so an unset ValidationResult reads as Valid.
''' </summary>
Friend Enum ValidationResult
  Valid
  Empty
  TooLong
  InvalidCharacters
  WhiteSpace
End Enum

#End Region
