' Stand-in for the InTheHand device and registration library of the handheld, which no registry
' serves. Only the members the program calls are here. The licence check always refuses.

Imports System.Security.Cryptography
Imports System.Text

Namespace InTheHand

    ''' <summary>The device: ID is this machine's id as hex digits with dashes.</summary>
    Public Class Device
        Public ReadOnly Property ID As String
            Get
                Dim sSource As String = Environment.MachineName
                If IO.File.Exists("/etc/machine-id") Then sSource = IO.File.ReadAllText("/etc/machine-id").Trim()
                Using md5 As MD5 = MD5.Create()
                    Return New Guid(md5.ComputeHash(Encoding.UTF8.GetBytes(sSource))).ToString().ToUpper()
                End Using
            End Get
        End Property
    End Class

    ''' <summary>The licence check. No key passes it here.</summary>
    Public Class Registration
        Public Shared Function Check(ByVal rpn() As Byte, ByVal sKey As String) As Boolean
            Return False
        End Function
    End Class

End Namespace

Namespace InTheHand.Windows.Forms

    ''' <summary>A plain dialog where a registration key is typed.</summary>
    Public Class RegistrationForm
        Inherits Form

        Private btRpn() As Byte
        Private txtKey As New TextBox
        Private btnOk As New Button
        Private btnCancel As New Button

        Public Sub New(ByVal rpn() As Byte)
            btRpn = rpn
            Text = "Registration"
            Dim lblKey As New Label With {.Text = "Key:", .Location = New Drawing.Point(8, 12), .Width = 40}
            txtKey.SetBounds(52, 8, 180, 24)
            btnOk.Text = "OK"
            btnOk.SetBounds(52, 40, 80, 24)
            btnOk.DialogResult = DialogResult.OK
            btnCancel.Text = "Cancel"
            btnCancel.SetBounds(152, 40, 80, 24)
            btnCancel.DialogResult = DialogResult.Cancel
            Controls.AddRange(New Control() {lblKey, txtKey, btnOk, btnCancel})
            AcceptButton = btnOk
            CancelButton = btnCancel
            ClientSize = New Drawing.Size(240, 72)
        End Sub

        Public ReadOnly Property Key As String
            Get
                Return txtKey.Text
            End Get
        End Property

        Public ReadOnly Property IsRegistered As Boolean
            Get
                Return InTheHand.Registration.Check(btRpn, Key)
            End Get
        End Property
    End Class

End Namespace
