' Layout Relatorios.Profissional.P078c: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' Sets up the Telerik report "P078c", which has only a parameterless constructor. All data
    ''' arrives as a List of Formula through AddRows, which hands it to Conteudo.AcrescentaDados
    ''' under "formulas". Formula carries the text fields, a System.Drawing.Image photo and two
    ''' Object properties, and declares the nested RegistoIndividualPercursoEscolar type.
    ''' </summary>
    Public Class P078c
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P078c"
            DocumentName = "P078c"
        End Sub

        ''' <summary>
        ''' With no constructor taking values, this list is the only data the class passes on. Each
        ''' call uses the same key "formulas".
        ''' </summary>
        Public Sub AddRows(formulas As System.Collections.Generic.List(Of Global.Relatorios.Profissional.P078c.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "formulas", formulas)
        End Sub

        Public Class Formula

            Public Property AnoInicioFim As String
            Public Property CargoDirecaoFinal As String
            Public Property ClassificacaoFinalCurso As String
            Public Property ConcelhoNaturalidade As String
            Public Property ConcelhoResidencia As String
            Public Property DataNascimento As String
            Public Property Disciplina As Object
            Public Property FotoAluno As System.Drawing.Image
            Public Property FreguesiaNaturalidade As String
            Public Property h_horasFCT As String
            Public Property HorasFCT As String
            Public Property IDRelatorio As String
            Public Property NomeAluno As String
            Public Property NomeCurso As String
            Public Property NomeMae As String
            Public Property NomePai As String
            Public Property NomePAP As String
            Public Property NotaFCT As String
            Public Property NotaPAP As String
            Public Property NumeroIdentificacao As String
            Public Property NumProcesso As String
            Public Property Observacoes As String
            Public Property Portaria As String
            ''' <summary>
            ''' Typed Object, so the compiler places no limit on what a caller stores here.
            ''' </summary>
            Public Property RegistosIndividuaisPercursoEscolar As Object
            Public Property ResidenciaAluno As String
            Public Property TelefoneAluno As String
            Public Property TipoIdentificacao As String

            ''' <summary>
            ''' Empty in this declaration. Its Disciplina, Modulo, Horas (Double), Classificacao,
            ''' Data, Ano and AnoLectivo properties come from its Partial declaration under
            ''' P078c.Formula.
            ''' </summary>
            Public Class RegistoIndividualPercursoEscolar
            End Class
        End Class
    End Class

End Namespace
