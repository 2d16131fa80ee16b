Imports System.Reflection

''' <summary>
''' Closes the modal dialogs a job opens while a test runs it (message boxes, the error dialog,
''' help windows), answering them as the test says, and keeps what each one showed.
''' </summary>
Public Class DialogWatcher
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    ''' <summary>Text shown by a dialog (any part of it) → text of the button to press.</summary>
    Public ReadOnly Answers As New Dictionary(Of String, String)
    ''' <summary>Form type name → what to do with it; True when the handler closed it itself.</summary>
    Public ReadOnly Handlers As New Dictionary(Of String, Func(Of Form, Boolean))
    Private ReadOnly mFailures As New List(Of Exception)
    Private WithEvents mTimer As New Timer With {.Interval = 150}

    Public Sub New()
        mTimer.Start()
    End Sub

    Public Function SawText(ByVal strText As String) As Boolean
        Return Seen.Any(Function(s) s.Contains(strText))
    End Function

    ''' <summary>
    ''' Works each dialog of type T (or of the form type name given) once from the dialog's own
    ''' message loop, so the dialogs it opens in turn are answered too, then closes it; one that
    ''' cannot be closed is noted in Seen and hidden. A failed check fails the test at Dispose.
    ''' </summary>
    Public Sub InDialog(Of T As Form)(ByVal oWork As Action(Of T), Optional ByVal strForm As String = Nothing)
        Dim oDone As New HashSet(Of Form)
        Handlers(If(strForm, GetType(T).Name)) = Function(f)
                                                     If oDone.Add(f) Then f.BeginInvoke(New MethodInvoker(
                                                         Sub()
                                                             Try
                                                                 oWork(CType(f, T))
                                                             Catch ex As Exception
                                                                 mFailures.Add(ex)
                                                             End Try
                                                             If f.Visible Then f.Close()
                                                             If f.Visible Then Seen.Add(f.GetType.Name & " could not be closed") : f.Hide()
                                                         End Sub))
                                                     Return True
                                                 End Function
    End Sub

    ''' <summary>Answers the file dialog by typing the path into its file name box and pressing Open.</summary>
    Public Sub PickFile(ByVal strPath As String)
        InDialog(Of Form)(Sub(f)
                              allControls(f).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = strPath
                              allControls(f).OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
                          End Sub, "DialogForm")
    End Sub

    ''' <summary>Answers an input box with the text given and OK.</summary>
    Public Sub InputText(ByVal strText As String)
        InDialog(Of Form)(Sub(f)
                              allControls(f).OfType(Of TextBox).First.Text = strText
                              allControls(f).OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                          End Sub, "Form")
    End Sub

    Private Sub mTimer_Tick(sender As Object, e As EventArgs) Handles mTimer.Tick
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList
            If Not oForm.Modal OrElse Not oForm.Visible Then Continue For
            Dim strText As String = describe(oForm)
            Seen.Add(strText)
            If Handlers.ContainsKey(oForm.GetType.Name) AndAlso Handlers(oForm.GetType.Name)(oForm) Then Continue For
            Dim strButton As String = Answers.Where(Function(a) strText.Contains(a.Key)).Select(Function(a) a.Value).FirstOrDefault
            Dim oButton As Button = If(strButton Is Nothing, Nothing, allControls(oForm).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = strButton))
            If oButton IsNot Nothing Then
                oButton.PerformClick()
                If oForm.Visible Then oForm.DialogResult = If(oButton.DialogResult = DialogResult.None, DialogResult.OK, oButton.DialogResult)
            Else
                oForm.DialogResult = DialogResult.Cancel
            End If
            If oForm.Visible Then oForm.Close()
        Next
    End Sub

    ''' <summary>Caption, every control's text and, for message boxes, the message.</summary>
    Private Shared Function describe(ByVal oForm As Form) As String
        Dim strParts As New List(Of String) From {oForm.GetType.Name, oForm.Text}
        For Each oControl As Control In allControls(oForm)
            If oControl.Text <> "" Then strParts.Add(oControl.Text)
        Next
        For Each oField As FieldInfo In oForm.GetType.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
            If oField.FieldType Is GetType(String) Then strParts.Add(CStr(oField.GetValue(oForm)))
        Next
        Return String.Join(" | ", strParts.Where(Function(s) s <> ""))
    End Function

    Public Shared Function allControls(ByVal oParent As Control) As IEnumerable(Of Control)
        Dim oList As New List(Of Control)
        For Each oControl As Control In oParent.Controls
            oList.Add(oControl)
            oList.AddRange(allControls(oControl))
        Next
        Return oList
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Stop()
        mTimer.Dispose()
        If mFailures.Count > 0 Then Throw New AggregateException(mFailures)
    End Sub
End Class
