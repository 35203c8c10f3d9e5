Imports System.Reflection
Imports InovarSisoDal.CentralCandidaturas

''' <summary>The application card (JMunicipiosFichaDeCandidatura) and its dialogs, opened from the grid cells.</summary>
Public Class FichaTests

    Private Shared Sub Clica(grelha As Gizmox.WebGUI.Forms.DataGridView, coluna As Integer, linha As Integer, Optional duplo As Boolean = False)
        Dim m = GetType(System.Windows.Forms.DataGridView).GetMethod(If(duplo, "OnCellDoubleClick", "OnCellClick"), BindingFlags.NonPublic Or BindingFlags.Instance)
        m.Invoke(grelha, {New System.Windows.Forms.DataGridViewCellEventArgs(coluna, linha)})
        Application.DoEvents()
    End Sub

    ''' <summary>Picks the year in the menu and clicks the edit cell of the pupil's row in the candidates tab.</summary>
    Private Shared Function AbreFicha(idAno As Integer, nome As String) As JMunicipiosFichaDeCandidatura
        Dim menu = Ambiente.AbreMenu()
        Ambiente.EscolheAno(menu, idAno)
        Dim cand = menu.TabCandidatos.Controls.OfType(Of MunicipiosCentralMatriculas)().Single()
        Dim row = cand.dgMatriculas.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(cand.dgtNome.Index).Value) = nome)
        Clica(cand.dgMatriculas, cand.dgtEditar.Index, row.Index)
        Return Ambiente.Aberto(Of JMunicipiosFichaDeCandidatura)()
    End Function

    <Fact>
    Public Sub Explora0()
        Dim menu = Ambiente.AbreMenu()
        For Each a In {1, 5, 6, 9, 10, 14, 15, 16}
            Try
                Ambiente.EscolheAno(menu, a)
                Dim cand = menu.TabCandidatos.Controls.OfType(Of MunicipiosCentralMatriculas)().Single()
                Console.WriteLine("ano {0}: {1}", a, String.Join(", ", cand.dgMatriculas.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(cand.dgtNome.Index).Value))))
            Catch ex As Exception
                Console.WriteLine("ano {0}: {1}", a, ex.Message)
            End Try
        Next
    End Sub

    <Fact>
    Public Sub Explora()
        Dim f = AbreFicha(9, "Rui Pedro Antunes")
        Console.WriteLine("guardar={0} text={1} grid={2} nome={3} rt={4} cei={5} rtp={6} adiar={7} cond={8} condsec={9} anot={10}", f.btnGuardar.Enabled, f.Text, f.dgEscolas.Rows.Count, f.txtNomeAluno.Text, f.CKBReduzTurma.Checked, f.ckbCEI.Checked, f.lblRTP.Visible, f.btnAdiarIngresso.Visible, f.btCondicional.Visible, f.btCondicionalSecundario.Visible, f.pnlAnotacao.Visible)
        For Each r As DataGridViewRow In f.dgEscolas.Rows
            Console.WriteLine(String.Join(" | ", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(If(TypeOf c.Value Is String, c.Value, If(c.Value Is Nothing, "", c.Value.GetType.Name))))))
        Next
        Console.WriteLine(String.Join(";", EnsinoBasico.MyMsg.Mostradas))
    End Sub
End Class
