' Layout family Relatorios.Alunos.EB067_HLP: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB067_HLP

    ''' <summary>
    ''' Horario is untyped Object. NovaVersaoHorario is a Boolean that reads False unless set.
    ''' </summary>
    Public Class Formula

        Public Property AnoLetivo As String
        Public Property Horario As Object
        Public Property NovaVersaoHorario As Boolean
        Public Property Professor As String
    End Class

    ''' <summary>
    ''' Report class for the EB067_HLP layout. Its Name and DocumentName are the namespace's last
    ''' segment.
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB067_HLP"
            DocumentName = "EB067_HLP"
        End Sub

        ''' <summary>
        ''' The String goes to Recebe under the key "valor1".
        ''' </summary>
        Public Sub New(valor1 As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Passes the Tipo value and then the Formula to Recebe, under the keys
        ''' "tipoCom2DiasFimDeSemana" and "formula".
        ''' </summary>
        Public Sub SetToReport(tipoCom2DiasFimDeSemana As Global.Relatorios.Common.SubHorario.Tipo, formula As Global.Relatorios.Alunos.EB067_HLP.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "tipoCom2DiasFimDeSemana", tipoCom2DiasFimDeSemana)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
        End Sub

        ''' <summary>
        ''' The flag goes to Recebe under "valor1", the same key the String constructor uses. If
        ''' both are called, Conteudo receives two values under one key, in call order.
        ''' </summary>
        Public Sub setImagemFSE(valor1 As Boolean)
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub
    End Class

End Namespace
