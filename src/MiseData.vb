''' <summary>
''' Form for writing one registry value: Load lists the hKeyNames roots and selects
''' HKEY_CURRENT_USER, the write button passes the fields to EcritureRegistre, and the insert button
''' calls Inserer.
''' </summary>
Public Class MiseData

    Private Sub MiseData_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        cboRacine.Items.AddRange([Enum].GetNames(GetType(hKeyNames)))
        cboRacine.SelectedItem = hKeyNames.HKEY_CURRENT_USER.ToString()
        cboType.SelectedIndex = 0
    End Sub

    Private Sub cmdEcrire_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEcrire.Click
        ' Both combo texts go through Enum.Parse, so they must name members of their enums
        ' exactly.
        EcritureRegistre([Enum].Parse(GetType(hKeyNames), cboRacine.Text), txtChemin.Text, txtNom.Text, [Enum].Parse(GetType(RegTypeNames), cboType.Text), txtValeur.Text)
    End Sub

    Private Sub cmdInserer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInserer.Click
        Inserer()
    End Sub
End Class
