Imports System.IO

Partial Public Class frmImportDict
    Inherits System.Windows.Forms.Form

    Public Sub New(ByRef rpn() As Byte)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        btRpn = rpn

    End Sub

    Private sInitialTran As String = ""
    Private bSuccess As Boolean = False
    Dim btRpn() As Byte = Nothing

    Private Sub frmImportDict_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set up the form
        Try
            With cmbTranslation
                .Items.Add(GetTranslationDesc("CHPINYIN"))
                .Items.Add(GetTranslationDesc("CHCANJIE"))
                .Items.Add(GetTranslationDesc("ENCHINES"))
                ' Saved before any import changes the setting, so the Closing handler can put it
                ' back if no import succeeds.
                sInitialTran = sDictTranslation
                .SelectedItem = GetTranslationDesc(sInitialTran)
            End With

        Catch ex As Exception
            MsgBox("Error loading form: " & ex.Message)
        End Try
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Try
            If dlgChooseFile.ShowDialog() <> DialogResult.OK Then Exit Sub
            Dim sFilePath As String = dlgChooseFile.FileName
            If Len(sFilePath) = 0 Then Exit Sub

            lblWait.Visible = True
            lblMsg.Text = ""
            lblMsg.Visible = True
            pBar.Visible = True

            'Close the dictionary
            CloseDict()

            ' The new translation is set and saved as CUR_TRANS before the import runs, because
            ' CreateDictFile builds files for the current translation.
            sDictTranslation = GetTranslationName(CStr(cmbTranslation.SelectedItem))
            SetOption("CUR_TRANS", sDictTranslation)
            'Call the routine to read the cedict file into our Dict object
            'then save the result as .dict and .tran files
            Me.ControlBox = False
            Me.cmbTranslation.Enabled = False
            Me.btnImport.Enabled = False
            Me.cbDeleteAfterImport.Enabled = False
            Me.cbDeleteOther.Enabled = False

            bSuccess = CreateDictFile(sFilePath, pBar, lblMsg)

            Me.ControlBox = True
            Me.cmbTranslation.Enabled = True
            Me.btnImport.Enabled = True
            Me.cbDeleteAfterImport.Enabled = True
            Me.cbDeleteOther.Enabled = True

            ' Reopened whether or not the import succeeded.
            OpenDict()

            If bSuccess Then
                If cbDeleteAfterImport.Checked Then
                    File.Delete(sFilePath)
                End If
                If cbDeleteOther.Checked Then
                    'Get list of available dictionaries
                    Dim arrFiles As ArrayList = GetAvlDictFiles()
                    For Each sDict As String In arrFiles
                        ' The translation just imported is skipped, so only the other
                        ' dictionaries' .dict and .tran files are deleted.
                        If sDict <> sDictTranslation Then
                            Dim sDictFile As String = sDictDirectory & "\" & sDict & ".dict"
                            File.Delete(sDictFile)
                            Dim sTranFile As String = sDictDirectory & "\" & sDict & ".tran"
                            File.Delete(sTranFile)
                        End If
                    Next
                End If
                ' The form closes only after a successful import; on failure it stays open for
                ' another try.
                Close()
            End If

        Catch ex As Exception
            MsgBox("Error importing cedict file: " & ex.Message)
        End Try
    End Sub

    Private Sub frmImportDict_Closing(ByVal sender As Object, _
                                      ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Runs on every close, including a cancel before any import. Without a successful
        ' import the saved translation and its dictionary are put back as well.
        If Not bSuccess Then
            sDictTranslation = sInitialTran
            SetOption("CUR_TRANS", sInitialTran)
            CloseDict()
            OpenDict()
        End If

    End Sub

End Class
