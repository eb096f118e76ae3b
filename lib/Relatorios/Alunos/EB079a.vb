' Layout Relatorios.Alunos.EB079a: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Telerik report whose own code only fixes its names. Callers pass a Construtor and a
    ''' Configuracao at construction. The table data then arrives through AddSource, and the column
    ''' header through SetCabecalhoDaTabela.
    ''' </summary>
    Public Class EB079a
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Sets Name and DocumentName, both members of the Telerik Report base, to the same code
        ''' "EB079a". The other constructor runs this one first.
        ''' </summary>
        Public Sub New()
            Name = "EB079a"
            DocumentName = "EB079a"
        End Sub

        Public Sub New(construtorEB079a As Global.Relatorios.Alunos.EB079a.Construtor, valor2 As Global.Relatorios.Alunos.EB079a.Configuracao)
            ' Chains to the parameterless constructor so both names are set before any value is
            ' handed over. In VB a chained constructor call must be the first statement.
            Me.New()
            ' Each value goes to Relatorios.Conteudo.Recebe together with this report and a
            ' literal key that matches the parameter name. Renaming a parameter does not change
            ' the key strings.
            Global.Relatorios.Conteudo.Recebe(Me, "construtorEB079a", construtorEB079a)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub

        ''' <summary>
        ''' The table goes to AcrescentaDados under "dt", while the excel flag goes to Recebe under
        ''' "excel". The two pieces reach the report through different calls.
        ''' </summary>
        Public Sub AddSource(dt As System.Data.DataTable, excel As Boolean)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
            Global.Relatorios.Conteudo.Recebe(Me, "excel", excel)
        End Sub

        ''' <summary>
        ''' Passes the NomeDisciplina instance to Recebe under the key "valor1". That type has
        ''' exactly twenty slots, Disc1 to Disc20, so no more than twenty values travel this way.
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(valor1 As Global.Relatorios.Alunos.EB079a.NomeDisciplina)
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Six Boolean switches. Any switch the caller does not set stays False.
        ''' </summary>
        Public Class Configuracao

            Public Property ComSombreado As Boolean
            Public Property EscondeData As Boolean
            Public Property EscondeDiretor As Boolean
            Public Property EscondeDT As Boolean
            Public Property EscondeSecretario As Boolean
            Public Property MostraLogoFSE As Boolean
        End Class

        ''' <summary>
        ''' Sixteen properties, mostly String. CursoCEF is Object and MostraFaltas is Boolean. Unset
        ''' strings stay Nothing and MostraFaltas stays False.
        ''' </summary>
        Public Class Construtor

            Public Property Ano As String
            Public Property AnoLetivo As String
            Public Property CursoCEF As Object
            Public Property DT As String
            Public Property Escola As String
            Public Property IDRelatorio As String
            Public Property Legenda As String
            Public Property LegendaObservacoes As String
            Public Property MostraFaltas As Boolean
            Public Property NomeOrgaoGestao As String
            Public Property OrgaoGestao As String
            Public Property Periodo As String
            Public Property Secretario As String
            Public Property TituloDocente As String
            Public Property TituloSecretario As String
            Public Property Turma As String
        End Class

        ''' <summary>
        ''' Every slot is typed Object, so any value, including Nothing, is accepted. Slots the
        ''' caller leaves unset stay Nothing.
        ''' </summary>
        Public Class NomeDisciplina

            Public Property Disc1 As Object
            Public Property Disc2 As Object
            Public Property Disc3 As Object
            Public Property Disc4 As Object
            Public Property Disc5 As Object
            Public Property Disc6 As Object
            Public Property Disc7 As Object
            Public Property Disc8 As Object
            Public Property Disc9 As Object
            Public Property Disc10 As Object
            Public Property Disc11 As Object
            Public Property Disc12 As Object
            Public Property Disc13 As Object
            Public Property Disc14 As Object
            Public Property Disc15 As Object
            Public Property Disc16 As Object
            Public Property Disc17 As Object
            Public Property Disc18 As Object
            Public Property Disc19 As Object
            Public Property Disc20 As Object
        End Class
    End Class

End Namespace
