''' <summary>
''' Lets the user choose whether the model is configuration driven and pick or remove a drawing
''' file, and reports both choices to listeners through events. The mDontReact flag mutes the
''' CheckedChanged handlers while the control sets option buttons itself, so ShowConfiguration can
''' show an outside setting without raising UpdateConfiguration back. Clicking a label only checks
''' its matching option button, so the choice goes through the same handlers. The drawing label
''' shows the chosen path, and Clear restores its default text.
''' </summary>
Public Class CapturePageDrawAndConfig

    ''' <summary>
    ''' True while a change is already being handled, so CheckedChanged handlers ignore changes
    ''' caused by ShowConfiguration or by their own event.
    ''' </summary>
    Private mDontReact As Boolean
    Private mDrawingFileName As String
    Public DefaultFolder As String

#Region " Events and Event Handlers & Functions "

    ''' <summary>
    ''' triggered When the configuration should be changed
    ''' </summary>
    ''' <param name="isDriven">If True, the model is configuration driven</param>
    ''' <remarks></remarks>
    Public Event UpdateConfiguration(ByVal isDriven As Boolean)

    Public Event SetDrawing(ByVal drawingFileName As String)

    Private Sub lblConfigDrivenNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblConfigDrivenNo.Click
        optConfigDrivenNo.Checked = True
    End Sub

    Private Sub lblConfigDrivenYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblConfigDrivenYes.Click
        optConfigDrivenYes.Checked = True
    End Sub

    Private Sub optConfigDrivenNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optConfigDrivenNo.CheckedChanged
        If Not mDontReact Then
            ' Only the button being checked acts; the button being unchecked also fires
            ' CheckedChanged.
            If optConfigDrivenNo.Checked Then
                ' Set before raising so that a listener calling ShowConfiguration does not cause a
                ' second UpdateConfiguration.
                mDontReact = True
                RaiseEvent UpdateConfiguration(False)
                mDontReact = False
            End If
        End If
    End Sub

    Private Sub optConfigDrivenYes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optConfigDrivenYes.CheckedChanged
        If Not mDontReact Then
            If optConfigDrivenYes.Checked Then
                mDontReact = True
                RaiseEvent UpdateConfiguration(True)
                mDontReact = False
            End If
        End If
    End Sub

    Sub ShowConfiguration(ByVal isDriven As Boolean)
        mDontReact = True
        If isDriven Then
            optConfigDrivenYes.Checked = True
        Else
            optConfigDrivenNo.Checked = True
        End If
        mDontReact = False
    End Sub

    Public Property DrawingFileName() As String
        Get
            Return mDrawingFileName
        End Get
        Set(ByVal value As String)
            mDrawingFileName = value
            ' An empty name updates the stored value but leaves the label text unchanged; Clear is
            ' what resets the label.
            If value <> String.Empty Then
                lblDrawingName.Text = value
            End If
        End Set
    End Property


    Public Sub Clear()
        lblDrawingName.Text = Strings.ctlCaptureModel_DWDrawings_lblDrawingName_Text
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        OpenFileDialog.InitialDirectory = DefaultFolder
        ' A cancelled dialog changes nothing, nor does a blank file name.
        If OpenFileDialog.ShowDialog() <> DialogResult.OK Then Return
        Dim fileName As String = OpenFileDialog.FileName
        If fileName <> "" Then
            lblDrawingName.Text = fileName
            RaiseEvent SetDrawing(fileName)
        End If
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' An empty name tells listeners that the drawing was removed.
        RaiseEvent SetDrawing("")
        Clear()
    End Sub

#End Region

End Class
