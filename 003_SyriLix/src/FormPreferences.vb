' Loads and saves which check boxes in EditsToRun are ticked, using selectedEditslist.txt in an
' IREdits folder under the user's application data folder. On load, saved states are applied to
' the check boxes, or every box is ticked when no file exists yet. OK marks the IRPreferances
' setting once and rewrites the file from the current ticks, while Cancel closes without writing.
Option Strict Off
Option Explicit On

Friend Class FormPreferences
	Inherits System.Windows.Forms.Form
	
	
	Private Sub FormPreferences_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
        Call PopulateEditCheckBoxes()
		
	End Sub
	
	Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
		
		Me.Close()
		
	End Sub
	
	Private Sub CmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOK.Click
		
        ' The setting only goes from False to True, so Save runs on the first OK alone.
        If My.Settings.IRPreferances = False Then
            My.Settings.IRPreferances = True
            My.Settings.Save()
        End If

        Call UpdateEditCheckBoxFile()
		
		Me.Close()
		
	End Sub
	
    Private Sub PopulateEditCheckBoxes()

        Dim nextline As String
        Dim EditNumber As String
        Dim EditState As String
        Dim fs, objtextstream, Edit
        On Error GoTo Err_During_Edit_Read

        fs = CreateObject("Scripting.FileSystemObject")

        ' The folder is made here so the later write, which creates only the file, has a place to
        ' put it.
        If fs.FolderExists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\IREdits") = False Then
            fs.CreateFolder(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\IREdits")
        End If

        If fs.FileExists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\IREdits\selectedEditslist.txt") Then
            objtextstream = fs.OpenTextFile(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\IREdits\selectedEditslist.txt", 1, True)

            Do While Not objtextstream.AtEndOfStream

                nextline = objtextstream.ReadLine
                ' Matches the written layout of ten key characters, then ": ", then the state at
                ' position 13; for example, "E100 Check: 1" gives key "E100 Check" and state "1".
                EditNumber = Trim(Mid(nextline, 1, 10))
                EditState = Mid(nextline, 13, 1)

                For Each Edit In EditsToRun
                    If (Trim(Mid(Edit.Text, 1, 10)) = EditNumber) Then
                        ' Any state other than "0" ticks the box, unmatched lines are ignored, and
                        ' boxes absent from the file keep their current tick.
                        Edit.Checked = IIf(EditState = "0", False, True)
                    End If
                Next

            Loop

            objtextstream.Close()

        Else

            For Each Edit In EditsToRun
                Edit.Checked = True
            Next

        End If

        Exit Sub

Err_During_Edit_Read:
        ' On any failure, the error is reported and the boxes stay as set so far.
        MsgBox("Error in PopulateEditCheckBoxes: " & Err.Number & vbCrLf & "Description: " & Err.Description, MsgBoxStyle.Critical)
    End Sub

    Private Sub UpdateEditCheckBoxFile()

        Dim fs, objtextstream, Edit

        On Error GoTo Err_During_Edit_Write

        fs = CreateObject("Scripting.FileSystemObject")

        If fs.FileExists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\IREdits\selectedEditslist.txt") Then
            ' Deleting first means the list is rewritten whole rather than appended to.
            fs.DeleteFile(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\IREdits\selectedEditslist.txt")
        End If

        objtextstream = fs.OpenTextFile(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\IREdits\selectedEditslist.txt", 2, True)

        For Each Edit In EditsToRun
            ' Writes one line per check box, in EditsToRun order.
            objtextstream.WriteLine(Mid(Edit.Text, 1, 10) & ": " & IIf(Edit.Checked = True, "1", "0"))
        Next

        objtextstream.Close()

        Exit Sub

Err_During_Edit_Write:
        MsgBox("Error in UpdateEditCheckBoxFile: " & Err.Number & vbCrLf & "Description: " & Err.Description, MsgBoxStyle.Critical)

    End Sub


    Private Sub Edits_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edits.Enter

    End Sub
End Class
