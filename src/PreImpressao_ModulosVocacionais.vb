' Offers the vocational modules for the class, subject and option group held in the session
' report, and stores the chosen module key in the print options. On load, a key/value table starts
' with a placeholder row of key 0, then one row per module, and is bound to cmbModulo. Each
' selection change that is not skipped is published on the Bus with the session id. BadDataOn
' rejects key 0.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Web
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Vocacional

Partial Public Class PreImpressao_ModulosVocacionais
    Inherits UserControlBase
    Implements ImPrePrintable

#Region "Messaging"
    Private Sub cmbModulo_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbModulo.SelectedValueChanged
        If cmbModulo.SkipSelectedValueChanged(Of Int32)(False) Then Return

        ' A missing selection is published as key 0.
        Bus.Publish(New Msg.AlterouModuloVocacionalSelecionadoPrePrint(MyBase.SessionId, cmbModulo.GetSelectedItem(Of Int32)("Key", 0)))
    End Sub
#End Region


#Region "Validar Dados Obrigatórios"
    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim lst As New Generic.List(Of String)

        If cmbModulo.GetSelectedItem(Of Int32)("Key", 0) = 0 Then
            lst.Add("Tem que selecionar um módulo.")
        End If

        Return lst
    End Function

#End Region

#Region "FillOptionsArray"
    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.PK_MatrizModuloVocacional = CInt(cmbModulo.SelectedValue)
    End Sub
#End Region

#Region "Form methods / events"
    Private Sub PreImpressao_Cargos_Load(sender As Object, e As EventArgs) Handles Me.Load
        With (SessionHelper.GetFromSession())
            PreencheModulos(.Report.FK_Turma, .Report.FK_Disciplina, .Report.FK_GrupoOpcaoDisciplinar)
        End With
    End Sub
#End Region

#Region "Métodos Auxiliares"
    Private Sub PreencheModulos(pkTurma As Int32, pkDisciplina As Int32, pkGrupoOpcaoDisciplinar As Int32)
        Dim docv As CursoService
        Dim docl As TurmaServiceNovoLayout
        Dim dt As DataTable

        dt = New DataTable
        dt.SetStructure()

        docv = New CursoService()
        ' The placeholder row comes first, and its key 0 is what BadDataOn treats as no module
        ' chosen.
        dt.Rows.Add(0, "<Selecionar módulo>")

        docl = New TurmaServiceNovoLayout()
        Dim groupAno = docl.VerificaAnoTurmaPelaTurma(pkTurma)
        ' The flag read for AtividadesExtraCurriculares decides which code goes into each label
        ' below.
        Dim isTurmaNumerica = groupAno(NivelEnsino.AtividadesExtraCurriculares)

        For Each modulo In docv.ListarModulosDaMatriz(pkDisciplina, pkTurma, pkGrupoOpcaoDisciplinar, False)
            ' With the flag false, Numero 3 and Descricao "X" give the label "3 - X". With the
            ' flag true, Cod takes the place of the number.
            Dim cod = If(isTurmaNumerica, modulo.Cod, modulo.Numero.ToString())
            Dim texto = "{0} - {1}".FormatWith(cod, modulo.Descricao)
            dt.Rows.Add(modulo.Pk_MatrizModuloVocacional, texto)
        Next modulo

        cmbModulo.SetDataSource(dt, "Key", "Value")
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
#End Region

End Class
