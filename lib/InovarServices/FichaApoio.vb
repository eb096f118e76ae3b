Namespace InovarServices

    ''' <summary>A pupil's support record (fichaapoio) and the reports attached to it (relatorioapoio).</summary>
    Partial Public Class FichaApoio

        ''' <summary>A file attached to a support record.</summary>
        Partial Public Class Anexo
            Public Property Id As Integer
            Public Property NomeFicheiro As String = ""
            Public Property Data As Date?
        End Class

        Private ReadOnly _pkFichaApoio As Integer

        Public Sub New(pkFichaApoio As Integer)
            _pkFichaApoio = pkFichaApoio
        End Sub

        ''' <summary>The files attached to the record, by date and name.</summary>
        Public Function GetAnexos() As List(Of Anexo)
            Return Db.Q("SELECT pk_relatorioapoio, coalesce(nomeficheiro, '') AS nomeficheiro, data FROM relatorioapoio WHERE fk_fichaapoio = @f ORDER BY data, nomeficheiro",
                        "f", _pkFichaApoio).Rows.Cast(Of DataRow)().Select(Function(r) New Anexo With {
                            .Id = Db.I(r, "pk_relatorioapoio"), .NomeFicheiro = Db.Str(r, "nomeficheiro"), .Data = Db.DN(r, "data")}).ToList()
        End Function

    End Class

End Namespace
