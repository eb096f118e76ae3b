Namespace InovarServices.AcessoMenusAlunos

    Partial Public Class ConfiguracaoDeAcesso

        ''' <summary>True when the profile may create records on the screen (same as PInserir).</summary>
        Public ReadOnly Property PCriar As Boolean
            Get
                Return PInserir
            End Get
        End Property

    End Class

    Partial Public Class AcessoMenusViewModel

        ''' <summary>
        ''' The access rules of one profile: for each screen of AcessosPorDefeito, the rule saved for the profile
        ''' (model ConfigMenuAlunos), else the screen's default.
        ''' </summary>
        Public Function LoadListaConfiguracoesAcesso(perfil As String) As List(Of ConfiguracaoDeAcesso)
            Dim guardados = NewModelPersistence.DeSerializeModel(Of List(Of ConfiguracaoDeAcesso))(AcessoMenus.ChaveModelo)
            Return ReuneListadeAcessos(New Dictionary(Of Integer, String) From {{0, perfil}}, AcessosPorDefeito, guardados)
        End Function

    End Class

End Namespace
