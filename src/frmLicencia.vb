''' <summary>
''' Lets the user enter and check licence data, reading and writing it through INI helpers. On load
''' it fills the associated-to text from one INI source, and the serial and key from the "Licencia"
''' section of another. Keystroke filters keep both entry boxes to digits, control keys and
''' separators. Leaving the serial box checks it and saves it, or blanks the saved value if the
''' check fails. The check button recomputes the key from the serial and associated-to text, saving
''' it and closing the form only on an exact match.
''' </summary>
Public Class frmLicencia

    Private Sub butCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancelar.Click
        Me.Close()
    End Sub

    Private Sub txtNumeroSerie_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumeroSerie.KeyPress
        ' Control characters such as Backspace must pass or editing breaks; setting Handled to
        ' True discards the key.
        If Char.IsDigit(e.KeyChar) Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf Char.IsSeparator(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtNumeroSerie_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNumeroSerie.KeyUp
        ' After the eighth character, for example "12345678", a hyphen is appended and the caret
        ' placed after it at position 9; skipping Backspace lets the user delete back past the
        ' hyphen.
        If txtNumeroSerie.Text.Length = 8 And e.KeyCode <> Keys.Back Then
            txtNumeroSerie.Text &= "-"
            txtNumeroSerie.SelectionStart = 9
        ElseIf e.KeyCode = Keys.Enter Then
            ' Enter is turned into a Tab keystroke, so focus moves on and Validated fires.
            SendKeys.Send(Chr(Keys.Tab))
        End If
    End Sub

    Private Sub txtNumeroSerie_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNumeroSerie.Validated
        ' Any non-empty text compares greater than "".
        If txtNumeroSerie.Text > "" Then
            If Not Comprobar_Serie_Programa(txtNumeroSerie.Text) Then
                MsgBox("Número de serie incorrecto", MsgBoxStyle.Information, "Licencia")
                Raldavo_INI_Graba("Licencia", "Serie", "")
            Else
                Raldavo_INI_Graba("Licencia", "Serie", txtNumeroSerie.Text)
            End If
        Else
            Beep()
        End If
    End Sub

    Private Sub frmLicencia_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtAsociadoA.Text = mINI.PosWin_INI_Lee("ACCESO", "SERIE")
        txtNumeroSerie.Text = Raldavo_INI_Lee("Licencia", "Serie")
        txtClaveSeguridad.Text = Raldavo_INI_Lee("Licencia", "Clave")
    End Sub

    Private Sub txtClaveSeguridad_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtClaveSeguridad.KeyPress
        If Char.IsDigit(e.KeyChar) Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf Char.IsSeparator(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub butComprobar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butComprobar.Click
        Dim sClaveInstallada As String
        If txtClaveSeguridad.Text = "" Then
            Beep()
        Else
            ' The expected key depends on the serial and associated-to text, so changing either
            ' without re-entering the key fails the comparison.
            sClaveInstallada = obtenerClaveSeguridad_V8(txtNumeroSerie.Text, txtAsociadoA.Text, "00000-00000")

            If sClaveInstallada = txtClaveSeguridad.Text Then
                MsgBox("Clave Correcta !", MsgBoxStyle.Information, "Licencia")
                Raldavo_INI_Graba("Licencia", "Clave", txtClaveSeguridad.Text)
                ' Closes the form through the cancel button's handler.
                butCancelar.PerformClick()
            Else
                Beep()
                txtClaveSeguridad.Text = ""
                Raldavo_INI_Graba("Licencia", "Clave", "")
            End If
        End If

    End Sub


End Class
