' Keeps the per-assembly list of Xpress inputs in the XpressInputData table. It uses the Group
' passed to the constructor for every database call and the stored project name as the
' AssemblyName filter. Callers create, save, delete and read XpressInput objects, and Save chooses
' between an update and an insert by counting rows under the old name. Display order lives in the
' Order column, and MoveUp and MoveDown swap an input with its neighbour through a temporary Order
' of 999, so the three updates in each must run in that sequence. Input types are stored as enum
' names with underscores turned into spaces and are parsed back the same way on read.
Imports MelbeVik.Helpers.Data

''' <summary>
''' Derives from MarshalByRefObject, so callers in another application domain work on this instance
''' by reference rather than on a copy.
''' </summary>
Public Class XpressInputs
    Inherits MarshalByRefObject

    ''' <summary>
    ''' Runs every query and command below; the class never opens connections itself.
    ''' </summary>
    Private mGroup As Group
    ''' <summary>
    ''' Every query filters on this as the AssemblyName column, so it decides which assembly's
    ''' inputs the instance sees.
    ''' </summary>
    Private mProjectName As String

    Public Sub New(ByVal group As Group, ByVal projectName As String)
        mGroup = group
        mProjectName = projectName
    End Sub

    ''' <summary>
    ''' Replaces the assembly filter after construction, so all later calls read and write the rows
    ''' of the new assembly.
    ''' </summary>
    Public WriteOnly Property AssemblyName() As String
        Set(ByVal Value As String)
            mProjectName = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes only AssemblyName, InputName and Order. The returned object is built from those same
    ''' values and is not read back from the table.
    ''' </summary>
    Public Function CreateInput(ByVal InputName As String, ByVal CurrentCount As Integer) As XpressInput
        Dim InsertQuery As New Helpers.Data.InsertQuery()
        InsertQuery.AddValue("AssemblyName", mProjectName)
        InsertQuery.AddValue("InputName", InputName)
        InsertQuery.AddValue("Order", CurrentCount)
        mGroup.DbExecute(InsertQuery.ToString("XpressInputData"))

        Return New XpressInput(mProjectName, InputName, CurrentCount)

    End Function

    Public Function UpdateOrder(ByVal InputName As String, ByVal NewOrder As Integer) As Boolean

    End Function

    ''' <summary>
    ''' Deletes the row matching the current assembly and name, and turns any database exception
    ''' into False. The other rows keep their Order values, so no renumbering happens here.
    ''' </summary>
    Public Function Delete(ByVal InputName As String) As Boolean
        Try
            Dim Query As String = String.Format("DELETE FROM [XpressInputData] WHERE [AssemblyName] = '{0}' AND [InputName] = '{1}'",
                Helpers.Data.DatabaseUtil.SqlSafe(mProjectName),
                Helpers.Data.DatabaseUtil.SqlSafe(InputName))
            mGroup.DbExecute(Query)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True whenever it finishes, and exceptions from the database calls reach the caller.
    ''' NewName, when not empty, overrides Input.InputName as the stored name on both paths.
    ''' </summary>
    Public Function Save(ByVal Input As XpressInput, ByVal OldName As String, Optional ByVal NewName As String = "") As Boolean

        Dim Query As String
        ' Looks up by OldName, not by Input.InputName, so a rename is found under the name the row
        ' currently has.
        Query = String.Format("SELECT COUNT(*) FROM [XpressInputData] WHERE [AssemblyName] = '{0}' AND [InputName] = '{1}'",
            Helpers.Data.DatabaseUtil.SqlSafe(mProjectName),
            Helpers.Data.DatabaseUtil.SqlSafe(OldName)
            )
        ' Any match with OldName updates that row, and zero matches insert a new row.
        Dim ExistingCount As Integer = mGroup.DbGetValue(Of Integer)(Query, 0)
        If ExistingCount > 0 Then
            'update
            Dim UpdateQuery As New Helpers.Data.UpdateQuery()
            ' The update is keyed on the old name, so changing InputName through NewName renames
            ' that same row instead of adding a second one.
            UpdateQuery.Where.AddCondition("AssemblyName", Helpers.Data.DatabaseUtil.SqlSafe(mProjectName))
            UpdateQuery.Where.AddCondition("InputName", Helpers.Data.DatabaseUtil.SqlSafe(OldName))
            UpdateQuery.AddValue("Order", Input.Order)
            If NewName = "" Then
                UpdateQuery.AddValue("InputName", Input.InputName)
            Else
                UpdateQuery.AddValue("InputName", NewName)
            End If
            UpdateQuery.AddValue("VariableType", InputTypeToString(Input.InputType))
            UpdateQuery.AddValue("Required", Input.Required)
            UpdateQuery.AddValue("MinimumValue", Input.MinimumValue)
            UpdateQuery.AddValue("MaximumValue", Input.MaximumValue)
            UpdateQuery.AddValue("Increment", Input.Increment)
            UpdateQuery.AddValue("ListData", Input.ListData)
            UpdateQuery.AddValue("CurrentValue", Input.CurrentValue)
            UpdateQuery.AddValue("DefaultValue", Input.DefaultValue)
            mGroup.DbExecute(UpdateQuery.ToString("XpressInputData", UpdateQuery.Where))

        Else
            'insert
            Dim InsertQuery As New Helpers.Data.InsertQuery()
            ' The insert path takes the assembly from the Input object, while the update path
            ' filters on this instance's project name.
            InsertQuery.AddValue("AssemblyName", Input.AssemblyName)
            If NewName = "" Then
                InsertQuery.AddValue("InputName", Input.InputName)
            Else
                InsertQuery.AddValue("InputName", NewName)
            End If
            InsertQuery.AddValue("Order", Input.Order)
            InsertQuery.AddValue("VariableType", InputTypeToString(Input.InputType))
            InsertQuery.AddValue("Required", Input.Required)
            InsertQuery.AddValue("MinimumValue", Input.MinimumValue)
            InsertQuery.AddValue("MaximumValue", Input.MaximumValue)
            InsertQuery.AddValue("Increment", Input.Increment)
            InsertQuery.AddValue("ListData", Input.ListData)
            InsertQuery.AddValue("CurrentValue", Input.CurrentValue)
            InsertQuery.AddValue("DefaultValue", Input.DefaultValue)
            mGroup.DbExecute(InsertQuery.ToString("XpressInputData"))

        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns inputs in Order order. In descending mode each Order is renumbered by read position
    ''' instead of taken from the row: stored orders 1, 2, 3 come back as rows 3, 2, 1 carrying
    ''' Order 1, 2, 3.
    ''' </summary>
    Public Function GetInputs(ByVal SortAssending As Boolean) As XpressInput()

        Dim Inputs As New ArrayList
        Dim Query As String
        ' Counter for the descending renumbering; it starts at 1 and rises once per row.
        Dim ThisItem As Integer = 1

        If SortAssending Then
            Query = String.Format("SELECT * FROM [XpressInputData] WHERE [AssemblyName] = '{0}' ORDER BY [Order] ASC", Helpers.Data.DatabaseUtil.SqlSafe(mProjectName))

        Else
            Query = String.Format("SELECT * FROM [XpressInputData] WHERE [AssemblyName] = '{0}' ORDER BY [Order] DESC", Helpers.Data.DatabaseUtil.SqlSafe(mProjectName))
        End If

        Using Data As IDataReader = mGroup.DbGetReader(Query)
            While Data.Read
                Dim NewInput As XpressInput
                If SortAssending Then
                    NewInput = New XpressInput(mProjectName, Helpers.Data.DatabaseUtil.DStr(Data.Item("InputName")), Helpers.Data.DatabaseUtil.DInt(Data.Item("Order")))
                Else
                    NewInput = New XpressInput(mProjectName, Helpers.Data.DatabaseUtil.DStr(Data.Item("InputName")), ThisItem)
                    ThisItem = ThisItem + 1
                End If
                ' Each column is read in its own Try, so a missing or unconvertible value falls
                ' back to an empty string, 0, "False" or Text_Box without losing the row.
                Try
                    NewInput.CurrentValue = Helpers.Data.DatabaseUtil.DStr(Data.Item("CurrentValue"))
                Catch ex As Exception
                    NewInput.CurrentValue = ""
                End Try
                Try
                    NewInput.DefaultValue = Helpers.Data.DatabaseUtil.DStr(Data.Item("DefaultValue"))
                Catch ex As Exception
                    NewInput.DefaultValue = ""
                End Try
                Try
                    NewInput.Increment = Helpers.Data.DatabaseUtil.DDbl(Data.Item("Increment"))
                Catch ex As Exception
                    NewInput.Increment = 0
                End Try
                Try
                    NewInput.ListData = Helpers.Data.DatabaseUtil.DStr(Data.Item("ListData"))
                Catch ex As Exception
                    NewInput.ListData = ""
                End Try
                Try
                    NewInput.MaximumValue = Helpers.Data.DatabaseUtil.DDbl(Data.Item("MaximumValue"))
                Catch ex As Exception
                    NewInput.MaximumValue = 0
                End Try
                Try
                    NewInput.MinimumValue = Helpers.Data.DatabaseUtil.DDbl(Data.Item("MinimumValue"))
                Catch ex As Exception
                    NewInput.MinimumValue = 0
                End Try
                Try
                    NewInput.Required = Helpers.Data.DatabaseUtil.DStr(Data.Item("Required"))
                Catch ex As Exception
                    NewInput.Required = "False"
                End Try
                Try
                    ' An unknown type name makes Enum.Parse throw, which lands in the catch and
                    ' falls back to Text_Box.
                    NewInput.InputType = InputTypeFromString(Helpers.Data.DatabaseUtil.DStr(Data.Item("VariableType")))
                Catch ex As Exception
                    NewInput.InputType = XpressInputTypes.Text_Box
                End Try
                Inputs.Add(NewInput)
            End While
        End Using

        ' Copies the ArrayList into a typed array. When nothing matched, an empty array is
        ' returned, not Nothing.
        If Inputs.Count > 0 Then
            Dim varOutput(Inputs.Count - 1) As XpressInput
            Inputs.CopyTo(varOutput)
            GetInputs = varOutput

        Else
            Return New XpressInput() {}
        End If

    End Function

    ''' <summary>
    ''' Unlike GetInputs, it has no per-column fallbacks, so a bad type name or conversion failure
    ''' reaches the caller. If several rows share the name, the last one read wins.
    ''' </summary>
    Public Function GetInput(ByVal InputName As String) As XpressInput
        Dim ReturnInput As XpressInput = Nothing
        Dim Found As Boolean = False
        Using Data As IDataReader = mGroup.DbGetReader(String.Format("SELECT * FROM [XpressInputData] WHERE [AssemblyName] = '{0}' AND [InputName] = '{1}'", Helpers.Data.DatabaseUtil.SqlSafe(mProjectName), Helpers.Data.DatabaseUtil.SqlSafe(InputName)))
            While Data.Read
                ReturnInput = New XpressInput(mProjectName, Helpers.Data.DatabaseUtil.DStr(Data.Item("InputName")), Helpers.Data.DatabaseUtil.DInt(Data.Item("Order")))
                ReturnInput.CurrentValue = Helpers.Data.DatabaseUtil.DStr(Data.Item("CurrentValue"))
                ReturnInput.DefaultValue = Helpers.Data.DatabaseUtil.DStr(Data.Item("DefaultValue"))
                ReturnInput.Increment = Helpers.Data.DatabaseUtil.DDbl(Data.Item("Increment"))
                ReturnInput.ListData = Helpers.Data.DatabaseUtil.DStr(Data.Item("ListData"))
                ReturnInput.MaximumValue = Helpers.Data.DatabaseUtil.DDbl(Data.Item("MaximumValue"))
                ReturnInput.MinimumValue = Helpers.Data.DatabaseUtil.DDbl(Data.Item("MinimumValue"))
                ReturnInput.Order = Helpers.Data.DatabaseUtil.DInt(Data.Item("Order"))
                ReturnInput.Required = Helpers.Data.DatabaseUtil.DStr(Data.Item("Required"))
                ReturnInput.InputType = InputTypeFromString(Helpers.Data.DatabaseUtil.DStr(Data.Item("VariableType")))
                Found = True
            End While
        End Using

        ' Found separates "no row" from a built object, giving Nothing when the reader returned no
        ' rows.
        If Found Then
            Return ReturnInput
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Compares names in memory, ignoring case and spaces, so "Wall Height" matches an existing
    ''' "wallheight". Other whitespace and punctuation still count.
    ''' </summary>
    Public Function AlreadyExists(ByVal InputName As String) As Boolean
        Dim oldName As String
        Dim NewValue As Boolean = False
        Using Data As IDataReader = mGroup.DbGetReader(String.Format("SELECT * FROM [XpressInputData] WHERE [AssemblyName] = '{0}'", Helpers.Data.DatabaseUtil.SqlSafe(mProjectName)))
            While Data.Read
                oldName = Helpers.Data.DatabaseUtil.DStr(Data.Item("InputName"))
                If InputName.ToLower.Replace(" ", "") = oldName.ToLower.Replace(" ", "") Then
                    NewValue = True
                    Exit While
                End If
            End While
        End Using
        Return NewValue
    End Function

    ''' <summary>
    ''' Returns False when no row matched, since OrderNo keeps its default 0, or when the row
    ''' already has Order 0. Otherwise it swaps the input with the row one position earlier.
    ''' </summary>
    Public Function MoveUp(ByVal InputName As String) As Boolean

        Dim Query As String
        Query = String.Format("SELECT [Order] FROM [XpressInputData] WHERE [AssemblyName] = '{0}' AND [InputName] = '{1}'",
            Helpers.Data.DatabaseUtil.SqlSafe(mProjectName),
            Helpers.Data.DatabaseUtil.SqlSafe(InputName)
            )

        Dim OrderNo As Integer

        Using Data As IDataReader = mGroup.DbGetReader(String.Format("SELECT * FROM [XpressInputData] WHERE [AssemblyName] = '{0}' AND [InputName] = '{1}'",
                                                                                Helpers.Data.DatabaseUtil.SqlSafe(mProjectName),
                                                                                Helpers.Data.DatabaseUtil.SqlSafe(InputName)))
            While Data.Read
                OrderNo = Helpers.Data.DatabaseUtil.DInt(Data.Item("Order"))
            End While
        End Using
        ' Treats 0 as the top of the list, so nothing is moved above it.
        If OrderNo = 0 Then
            Return False
        End If

        Dim UpdateAbove As New Helpers.Data.UpdateQuery()
        Dim UpdateAboveCondiions As New Helpers.Data.WhereClause()
        Dim UpdateBelow As New Helpers.Data.UpdateQuery()
        Dim UpdateBelowCondiions As New Helpers.Data.WhereClause()
        Dim UpdateClicked As New Helpers.Data.UpdateQuery()
        Dim UpdateClickedCondiions As New Helpers.Data.WhereClause()

        'set the clicked item to a temporay number
        UpdateAboveCondiions.AddCondition("AssemblyName", mProjectName)
        ' The swap matches rows by Order, not by name. With OrderNo 3, the row at 3 moves to 999,
        ' the row at 2 moves to 3, and the row at 999 moves to 2.
        UpdateAboveCondiions.AddCondition("Order", OrderNo)
        ' Parking the row at 999 first keeps the next update, which writes OrderNo, from also
        ' catching the row being moved.
        UpdateClicked.AddValue("Order", 999)
        mGroup.DbExecute(UpdateClicked.ToString("XpressInputData", UpdateAboveCondiions))

        'Update the previous group to be this number
        UpdateBelowCondiions.AddCondition("AssemblyName", mProjectName)
        UpdateBelowCondiions.AddCondition("Order", OrderNo - 1)
        UpdateBelow.AddValue("Order", OrderNo)
        mGroup.DbExecute(UpdateBelow.ToString("XpressInputData", UpdateBelowCondiions))

        'set the clicked group to be the upper group
        UpdateClickedCondiions.AddCondition("AssemblyName", mProjectName)
        UpdateClickedCondiions.AddCondition("Order", 999)
        UpdateAbove.AddValue("Order", OrderNo - 1)
        mGroup.DbExecute(UpdateAbove.ToString("XpressInputData", UpdateClickedCondiions))

        Return True

    End Function

    ''' <summary>
    ''' Returns False when the input already has the assembly's highest Order. Otherwise it swaps
    ''' the input with the row one position later.
    ''' </summary>
    Public Function MoveDown(ByVal InputName As String) As Boolean


        Dim OrderNo As Integer

        ' DbGetMax finds the highest Order within this assembly only, because of the AssemblyName
        ' condition.
        Dim MaxOrder As Integer = mGroup.DbGetMax("XpressInputData", "[Order]", "[AssemblyName] = '" & Helpers.Data.DatabaseUtil.SqlSafe(mProjectName) & "'")

        Dim Query As String
        Query = String.Format("SELECT [Order] FROM [XpressInputData] WHERE [AssemblyName] = '{0}' AND [InputName] = '{1}'",
            Helpers.Data.DatabaseUtil.SqlSafe(mProjectName),
            Helpers.Data.DatabaseUtil.SqlSafe(InputName)
            )
        Using Data As IDataReader = mGroup.DbGetReader(String.Format("SELECT * FROM [XpressInputData] WHERE [AssemblyName] = '{0}' AND [InputName] = '{1}'",
                                                                                Helpers.Data.DatabaseUtil.SqlSafe(mProjectName),
                                                                                Helpers.Data.DatabaseUtil.SqlSafe(InputName)))
            While Data.Read
                OrderNo = Helpers.Data.DatabaseUtil.DInt(Data.Item("Order"))
            End While
        End Using
        If OrderNo = MaxOrder Then
            Return False
        End If

        Dim UpdateAbove As New Helpers.Data.UpdateQuery()
        Dim UpdateAboveCondiions As New Helpers.Data.WhereClause()
        Dim UpdateBelow As New Helpers.Data.UpdateQuery()
        Dim UpdateBelowCondiions As New Helpers.Data.WhereClause()
        Dim UpdateClicked As New Helpers.Data.UpdateQuery()
        Dim UpdateClickedCondiions As New Helpers.Data.WhereClause()


        'set the clicked item to a temporay number
        UpdateAboveCondiions.AddCondition("AssemblyName", mProjectName)
        ' Same three-step swap as MoveUp in the other direction. With OrderNo 2, the row at 2
        ' moves to 999, the row at 3 moves to 2, and the row at 999 moves to 3.
        UpdateAboveCondiions.AddCondition("Order", OrderNo)
        UpdateClicked.AddValue("Order", 999)
        mGroup.DbExecute(UpdateClicked.ToString("XpressInputData", UpdateAboveCondiions))

        'Update the next group to be this number
        UpdateBelowCondiions.AddCondition("AssemblyName", mProjectName)
        UpdateBelowCondiions.AddCondition("Order", OrderNo + 1)
        UpdateBelow.AddValue("Order", OrderNo)
        mGroup.DbExecute(UpdateBelow.ToString("XpressInputData", UpdateBelowCondiions))

        'set the clicked group to be the lower group
        UpdateClickedCondiions.AddCondition("AssemblyName", mProjectName)
        UpdateClickedCondiions.AddCondition("Order", 999)
        UpdateAbove.AddValue("Order", OrderNo + 1)
        mGroup.DbExecute(UpdateAbove.ToString("XpressInputData", UpdateClickedCondiions))

        Return True

    End Function

    ''' <summary>
    ''' Turns an enum name into the stored text, for example Text_Box becomes "Text Box".
    ''' InputTypeFromString reverses this.
    ''' </summary>
    Private Function InputTypeToString(ByVal inputType As XpressInputTypes) As String
        Return inputType.ToString.Replace("_"c, " "c)
    End Function

    Private Function InputTypeFromString(ByVal inputTypeString As String) As XpressInputTypes
        ' Enum.Parse is case-sensitive here and throws ArgumentException for a name that is not in
        ' XpressInputTypes.
        Return CType([Enum].Parse(GetType(XpressInputTypes), inputTypeString.Replace(" "c, "_"c)), XpressInputTypes)
    End Function

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

End Class
