''' <summary>
''' A user control that shows and edits one remote's eight on/off settings, kept in the INI section
''' named "Mando" plus the remote's number. Setting NumeroDeMando loads that section, first writing
''' defaults if the section is new. The loaded values go into the shared parMando entry and into the
''' checkboxes. Each checkbox click then writes its own new state back to the same section. The
''' number must be set before any click, since the handlers build the section name from it.
''' </summary>
Public Class ControlVisorMando

    Private _NumeroDeMando As Byte

    Public Property NumeroDeMando() As Byte
        Get
            Return _NumeroDeMando
        End Get
        Set(ByVal value As Byte)
            ' The tab caption shows the number, so remote 3 gives "Num.: 3".
            TabMando.Text = "Num.: " & value
            ' Loading runs before the field is stored, so the loader works from its parameter
            ' rather than from the property, which still holds the old number.
            LeeValoresMandoDelINI(value)
            _NumeroDeMando = value
        End Set
    End Property

    Private Sub LeeValoresMandoDelINI(ByVal nMando As Byte)

        ' Context is set on cDebug before the Try so it is already in place if the Catch below
        ' logs an error.
        cDebug.NumeroDeMando = nMando
        cDebug.Capa = "Presentación"
        cDebug.ClaseForm = "ControlVisorMando"

        Try

            ' Only FamiliaVerPorLista is checked as the marker of a new section. When it is empty,
            ' all eight keys are seeded: the five display flags with "0" and the three SEG flags
            ' with "1". A section that has this key but lacks others gets no defaults.
            If mINI.Raldavo_INI_Lee("Mando" & nMando, "FamiliaVerPorLista") = "" Then
                mINI.Raldavo_INI_Graba("Mando" & nMando, "FamiliaVerPorLista", "0")
                mINI.Raldavo_INI_Graba("Mando" & nMando, "FamiliaMantenerEnPantalla", "0")
                mINI.Raldavo_INI_Graba("Mando" & nMando, "PLUVerPorLista", "0")
                mINI.Raldavo_INI_Graba("Mando" & nMando, "PLUMantenerEnPantalla", "0")
                mINI.Raldavo_INI_Graba("Mando" & nMando, "AgruparArticulos", "0")
                mINI.Raldavo_INI_Graba("Mando" & nMando, "AnulacionLineas", "1")
                mINI.Raldavo_INI_Graba("Mando" & nMando, "InvitacionTotal", "1")
                mINI.Raldavo_INI_Graba("Mando" & nMando, "CambioImportes", "1")
            End If

            ' The remote number indexes the shared parMando table. A number outside its range
            ' throws, and the Catch logs it.
            With parMando(nMando)
                ' Each stored text value is turned into a Boolean by miBool.
                .FamiliaVerPorLista = mINI.miBool(mINI.Raldavo_INI_Lee("Mando" & nMando, "FamiliaVerPorLista"))
                .FamiliaMantenerEnPantalla = mINI.miBool(mINI.Raldavo_INI_Lee("Mando" & nMando, "FamiliaMantenerEnPantalla"))
                .PLUVerPorLista = mINI.miBool(mINI.Raldavo_INI_Lee("Mando" & nMando, "PLUVerPorLista"))
                .PLUMantenerEnPantalla = mINI.miBool(mINI.Raldavo_INI_Lee("Mando" & nMando, "PLUMantenerEnPantalla"))
                .AgruparArticulos = mINI.miBool(mINI.Raldavo_INI_Lee("Mando" & nMando, "AgruparArticulos"))
                .Anulacion_Lineas = mINI.miBool(mINI.Raldavo_INI_Lee("Mando" & nMando, "AnulacionLineas"))
                .Invitacion_Total = mINI.miBool(mINI.Raldavo_INI_Lee("Mando" & nMando, "InvitacionTotal"))
                .Cambio_Importes = mINI.miBool(mINI.Raldavo_INI_Lee("Mando" & nMando, "CambioImportes"))

                ' The checkboxes mirror the parMando values just loaded.
                Me.chkFAMLista.Checked = .FamiliaVerPorLista
                Me.chkFAMMantener.Checked = .FamiliaMantenerEnPantalla
                Me.chkPLULista.Checked = .PLUVerPorLista
                Me.chkPLUMantener.Checked = .PLUMantenerEnPantalla
                Me.chkAgruparPlus.Checked = .AgruparArticulos

                Me.chkSEGAnularLineas.Checked = .Anulacion_Lineas
                Me.chkSEGInvitacionTotal.Checked = .Invitacion_Total
                Me.chkSEGCambiarImportes.Checked = .Cambio_Importes

            End With

        Catch ex As Exception
            ' Errors are logged, not rethrown, so the setter still stores the new number even if
            ' loading failed partway.
            cDebug.Graba_ControlDeErrores("LeeValoresMandoDelINI", ex.Message)
        End Try

    End Sub

    Private Sub chkFAMLista_Click(sender As System.Object, e As System.EventArgs) Handles chkFAMLista.Click
        ' Click handlers write only to the INI through Bool_01; parMando keeps its old value until
        ' the number is set again. With remote 2, the section is "Mando2".
        mINI.Raldavo_INI_Graba("Mando" & NumeroDeMando, "FamiliaVerPorLista", mINI.Bool_01(chkFAMLista.Checked))
    End Sub

    Private Sub chkFAMMantener_Click(sender As System.Object, e As System.EventArgs) Handles chkFAMMantener.Click
        mINI.Raldavo_INI_Graba("Mando" & NumeroDeMando, "FamiliaMantenerEnPantalla", mINI.Bool_01(chkFAMMantener.Checked))
    End Sub

    Private Sub chkPLULista_Click(sender As System.Object, e As System.EventArgs) Handles chkPLULista.Click
        mINI.Raldavo_INI_Graba("Mando" & NumeroDeMando, "PLUVerPorLista", mINI.Bool_01(chkPLULista.Checked))
    End Sub

    Private Sub chkPLUMantener_Click(sender As System.Object, e As System.EventArgs) Handles chkPLUMantener.Click
        mINI.Raldavo_INI_Graba("Mando" & NumeroDeMando, "PLUMantenerEnPantalla", mINI.Bool_01(chkPLUMantener.Checked))
    End Sub

    Private Sub chkAgruparPlus_Click(sender As System.Object, e As System.EventArgs) Handles chkAgruparPlus.Click
        mINI.Raldavo_INI_Graba("Mando" & NumeroDeMando, "AgruparArticulos", mINI.Bool_01(chkAgruparPlus.Checked))
    End Sub

    Private Sub chkSEGAnularLineas_Click(sender As System.Object, e As System.EventArgs) Handles chkSEGAnularLineas.Click
        ' The three SEG checkboxes follow the same write-back pattern, each under its own key.
        mINI.Raldavo_INI_Graba("Mando" & NumeroDeMando, "AnulacionLineas", mINI.Bool_01(chkSEGAnularLineas.Checked))
    End Sub

    Private Sub chkSEGInvitacionTotal_Click(sender As System.Object, e As System.EventArgs) Handles chkSEGInvitacionTotal.Click
        mINI.Raldavo_INI_Graba("Mando" & NumeroDeMando, "InvitacionTotal", mINI.Bool_01(chkSEGInvitacionTotal.Checked))
    End Sub

    Private Sub chkSEGCambiarImportes_Click(sender As System.Object, e As System.EventArgs) Handles chkSEGCambiarImportes.Click
        mINI.Raldavo_INI_Graba("Mando" & NumeroDeMando, "CambioImportes", mINI.Bool_01(chkSEGCambiarImportes.Checked))
    End Sub
End Class
