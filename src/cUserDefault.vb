Namespace UserDefault

    Public Class cUserDefault

        Public MYMK3D As New cMK3D
        Dim WithEvents MyForm As Form
        Dim MyKey As Integer

        Public Sub ShowDirectX3DForm()

            MyForm = New Form
            MyForm.Show()

        End Sub

        Private Sub MyForm_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles MyForm.KeyPress

            ' Keeps the character code of the last typed key.
            MyKey = AscW(e.KeyChar)

        End Sub

        Private Sub MyForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyForm.FormClosing

            ' Closing is cancelled and turned into Escape. The form then lives on until
            ' DeleteDirectX3DForm disposes it.
            MyKey = Keys.Escape
            e.Cancel = True

        End Sub

        Public Function GetDirectX3DForm() As Form

            Return MyForm

        End Function

        Public Function GetKeyAscii() As Integer

            ' Returns the key once and clears it. 0 means no key.
            GetKeyAscii = MyKey
            MyKey = 0

        End Function

        Public Sub DeleteDirectX3DForm()

            MyForm.Dispose()
            MyForm = Nothing

        End Sub

    End Class

End Namespace
