' Layout Relatorios.Profissional.P65B: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' The constructor takes a single untyped header, and AddSource takes a row table under the key
    ''' "dT".
    ''' </summary>
    Public Class P65B
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P65B"
            DocumentName = "P65B"
        End Sub

        ''' <summary>
        ''' cons is typed Object, so a Construtor is not required here. Any value reaches Recebe
        ''' under the key "cons".
        ''' </summary>
        Public Sub New(cons As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "cons", cons)
        End Sub

        Public Sub AddSource(dT As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dT", dT)
        End Sub

        ''' <summary>
        ''' The header has three parallel sets of 16 slots. For each n from 1 to 16, Aula n, Dia n
        ''' and Mod n share the same index. Every slot is Object and starts as Nothing, so an index
        ''' the caller never fills stays empty.
        ''' </summary>
        Public Class Construtor

            Public Property AnoInicioFim As String
            Public Property AnoLetivo As String
            Public Property Aula1 As Object
            Public Property Aula2 As Object
            Public Property Aula3 As Object
            Public Property Aula4 As Object
            Public Property Aula5 As Object
            Public Property Aula6 As Object
            Public Property Aula7 As Object
            Public Property Aula8 As Object
            Public Property Aula9 As Object
            Public Property Aula10 As Object
            Public Property Aula11 As Object
            Public Property Aula12 As Object
            Public Property Aula13 As Object
            Public Property Aula14 As Object
            Public Property Aula15 As Object
            Public Property Aula16 As Object
            Public Property Dia1 As Object
            Public Property Dia2 As Object
            Public Property Dia3 As Object
            Public Property Dia4 As Object
            Public Property Dia5 As Object
            Public Property Dia6 As Object
            Public Property Dia7 As Object
            Public Property Dia8 As Object
            Public Property Dia9 As Object
            Public Property Dia10 As Object
            Public Property Dia11 As Object
            Public Property Dia12 As Object
            Public Property Dia13 As Object
            Public Property Dia14 As Object
            Public Property Dia15 As Object
            Public Property Dia16 As Object
            ''' <summary>
            ''' Mes, NomeCurso, NomeMod and NomeTurma are the only String fields; each is Nothing
            ''' until set.
            ''' </summary>
            Public Property Mes As String
            Public Property Mod1 As Object
            Public Property Mod2 As Object
            Public Property Mod3 As Object
            Public Property Mod4 As Object
            Public Property Mod5 As Object
            Public Property Mod6 As Object
            Public Property Mod7 As Object
            Public Property Mod8 As Object
            Public Property Mod9 As Object
            Public Property Mod10 As Object
            Public Property Mod11 As Object
            Public Property Mod12 As Object
            Public Property Mod13 As Object
            Public Property Mod14 As Object
            Public Property Mod15 As Object
            Public Property Mod16 As Object
            Public Property NomeCurso As String
            Public Property NomeMod As String
            Public Property NomeTurma As String
        End Class
    End Class

End Namespace
