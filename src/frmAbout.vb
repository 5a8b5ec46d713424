' Shows an about dialog with the version, installed dictionaries, current translation and word
' count, and for unregistered copies the trial days left plus a button that opens a registration
' form and saves the key it returns.
Option Strict On
Option Explicit On 

Imports InTheHand.Windows.Forms
Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Reflection

Imports LanreNex.modGlobals
Imports LanreNex.modOptions

Public Class frmAbout

    ''' <summary>
    ''' Holds the same array passed to the constructor, which goes to the key check and to the
    ''' registration form.
    ''' </summary>
    Private btRpn() As Byte = Nothing

    Public Sub New(ByRef rpn() As Byte)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call

        btRpn = rpn
    End Sub

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iMajorVer, iMinorVer As Integer

        Dim alDicts As ArrayList
        ' Display copyright year
        If (Year(Date.Today) > 2005) Then
            ' The designer text stays unless the current year is past the base year, in which case
            ' a range ending in the current year is shown.
            lblCopyright.Text = "© 2005 - " & Year(Date.Today) & " Selrazo LLC, Example Partner Co."
        End If
        ' Display version information
        iMajorVer = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major
        iMinorVer = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor
        lblVersion.Text &= iMajorVer & "." & iMinorVer
        ' Display list of available dictionaries
        alDicts = GetAvlDictFiles()
        For Each f As String In alDicts
            Dim s As String = GetTranslationDesc(f)
            Me.lstDicts.Items.Add(s)
        Next
        ' Display current selected translation
        lblCurTrans.Text &= GetTranslationDesc(sDictTranslation)
        ' Display number of words in dictionary
        lblNumWords.Text &= iDictWordCount
        ' Display registration information if it's trial version
        If (IsRKOk(btRpn) = False) Then
            ' Days count down from 30: with iDaysExpired at 12 the label gains "18 days left". The
            ' device ID is shown for registration.
            lblTrialVer.Text &= vbCrLf & CInt(30 - iDaysExpired) & " days left"
            lblTrialVer.Visible = True
            Dim dev As InTheHand.Device
            dev = New InTheHand.Device
            lblDevice.Text = dev.ID()
            btnRegister.Visible = True
        End If
    End Sub

    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        Dim frmReg As RegistrationForm
        Dim sRegKey As String

        frmReg = New RegistrationForm(btRpn)
        frmReg.ShowDialog()
        ' The key is saved only on a reported registration; the form closes either way.
        If (frmReg.IsRegistered() = True) Then
            sRegKey = frmReg.Key()
            SetRegKey(sRegKey)
        End If

        Me.Close()
    End Sub

End Class
