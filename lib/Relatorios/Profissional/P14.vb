' Layout Relatorios.Profissional.P14: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' The report is fed in two stages. The constructor passes the header object and two untyped
    ''' values. SetToReport later passes the row table and the Cabecalho column titles. Both stages
    ''' go through Conteudo.Recebe, and each key is a literal string equal to the parameter's name.
    ''' </summary>
    Public Class P14
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Name identifies the report item in Telerik Reporting, and DocumentName is the name given
        ''' to the rendered document. Both are set to the class name here.
        ''' </summary>
        Public Sub New()
            Name = "P14"
            DocumentName = "P14"
        End Sub

        ''' <summary>
        ''' modificacao014i and usar2modificadores are typed Object, so the compiler accepts any
        ''' value. VB requires Me.New() to be the first statement, so the names are set before
        ''' Recebe sees the report.
        ''' </summary>
        Public Sub New(c As Global.Relatorios.Profissional.P14.Construtor, modificacao014i As Object, usar2modificadores As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "c", c)
            Global.Relatorios.Conteudo.Recebe(Me, "modificacao014i", modificacao014i)
            Global.Relatorios.Conteudo.Recebe(Me, "usar2modificadores", usar2modificadores)
        End Sub

        ''' <summary>
        ''' The DataTable goes through Recebe here, the same path as the constructor values. In the
        ''' sibling reports, AddSource uses AcrescentaDados instead.
        ''' </summary>
        Public Sub SetToReport(dT As System.Data.DataTable, cabecalho As Global.Relatorios.Profissional.P14.Cabecalho)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalho", cabecalho)
        End Sub

        ''' <summary>
        ''' Column header slots are numbered 3 to 18. Each index n has four properties: ComFaltaNota
        ''' n, Disciplina n, Modulo n and Nota n. That gives 16 indexes times 4 properties, or 64
        ''' properties. To fill index 5, a caller sets Disciplina5, Modulo5, Nota5 and
        ''' ComFaltaNota5. Every property is Object and starts as Nothing.
        ''' </summary>
        Public Class Cabecalho

            Public Property ComFaltaNota3 As Object
            Public Property ComFaltaNota4 As Object
            Public Property ComFaltaNota5 As Object
            Public Property ComFaltaNota6 As Object
            Public Property ComFaltaNota7 As Object
            Public Property ComFaltaNota8 As Object
            Public Property ComFaltaNota9 As Object
            Public Property ComFaltaNota10 As Object
            Public Property ComFaltaNota11 As Object
            Public Property ComFaltaNota12 As Object
            Public Property ComFaltaNota13 As Object
            Public Property ComFaltaNota14 As Object
            Public Property ComFaltaNota15 As Object
            Public Property ComFaltaNota16 As Object
            Public Property ComFaltaNota17 As Object
            Public Property ComFaltaNota18 As Object
            Public Property Disciplina3 As Object
            Public Property Disciplina4 As Object
            Public Property Disciplina5 As Object
            Public Property Disciplina6 As Object
            Public Property Disciplina7 As Object
            Public Property Disciplina8 As Object
            Public Property Disciplina9 As Object
            Public Property Disciplina10 As Object
            Public Property Disciplina11 As Object
            Public Property Disciplina12 As Object
            Public Property Disciplina13 As Object
            Public Property Disciplina14 As Object
            Public Property Disciplina15 As Object
            Public Property Disciplina16 As Object
            Public Property Disciplina17 As Object
            Public Property Disciplina18 As Object
            Public Property Modulo3 As Object
            Public Property Modulo4 As Object
            Public Property Modulo5 As Object
            Public Property Modulo6 As Object
            Public Property Modulo7 As Object
            Public Property Modulo8 As Object
            Public Property Modulo9 As Object
            Public Property Modulo10 As Object
            Public Property Modulo11 As Object
            Public Property Modulo12 As Object
            Public Property Modulo13 As Object
            Public Property Modulo14 As Object
            Public Property Modulo15 As Object
            Public Property Modulo16 As Object
            Public Property Modulo17 As Object
            Public Property Modulo18 As Object
            Public Property Nota3 As Object
            Public Property Nota4 As Object
            Public Property Nota5 As Object
            Public Property Nota6 As Object
            Public Property Nota7 As Object
            Public Property Nota8 As Object
            Public Property Nota9 As Object
            Public Property Nota10 As Object
            Public Property Nota11 As Object
            Public Property Nota12 As Object
            Public Property Nota13 As Object
            Public Property Nota14 As Object
            Public Property Nota15 As Object
            Public Property Nota16 As Object
            Public Property Nota17 As Object
            Public Property Nota18 As Object
        End Class

        ''' <summary>
        ''' Header text for the report. The four Esconde flags are Booleans that start False, so a
        ''' caller that sets none of them leaves every one False.
        ''' </summary>
        Public Class Construtor

            Public Property AnoInicioFim As String
            Public Property AnoLetivo As String
            Public Property CargoDireccao As String
            Public Property EscondeDC As Boolean
            Public Property EscondeDiretor As Boolean
            Public Property EscondeDT As Boolean
            Public Property EscondeSecretario As Boolean
            Public Property Legenda As String
            Public Property LocalidadeEscola As String
            Public Property NomeCurso As String
            Public Property NomeDC As String
            Public Property NomeDireccao As String
            Public Property NomeDT As String
            Public Property NomeEscola As String
            Public Property NomeMod As String
            Public Property NomeSecretario As String
            Public Property NomeTurma As String
            Public Property Periodo As String
            Public Property Periodo2 As String
            Public Property TituloDT As String
            Public Property TituloRelatorio As String
            Public Property TituloSecretario As String
        End Class

        ''' <summary>
        ''' The members have implicit values counted from 0: Averbamento is 0 and Modificacao014i is
        ''' 9. Inserting a member anywhere but the end renumbers every member after it.
        ''' </summary>
        Public Enum TipoRelatorio
            Averbamento
            Caracterizacao
            Normal
            P14P
            PautaAvaliacaoComAverbamento
            PautaAvaliacaoSemAverbamento
            PautaPeriodicaProfissional
            PautaPeriodicaProfissionalComAverbamento
            SemAverbamento
            Modificacao014i
        End Enum
    End Class

End Namespace
