' Answers whether a student has a DL54 state for diplomas and certificates in a given school year,
' with a caller-chosen fallback.
Imports DL54

Public Class CertificadosDiplomasReportsHelper
    Friend Shared Function TemDL54(idAluno As Int32, anoLetivo As Int32, defaultValue As Boolean) As Boolean
        Dim ret = DL54_Service.EstadoParaDiplomasCertificados(idAluno, anoLetivo)
        ' A null result from the service means no recorded state, so the default is returned.
        Return If(ret.HasValue, ret.Value, defaultValue)
    End Function

    Friend Shared Function TemDL54(idAluno As Int32, dataConclusao As String, defaultValue As Boolean) As Boolean
        ' Only the year of the parsed completion date is used as the school year.
        Return TemDL54(idAluno, Utils.CDateMinha(dataConclusao).Year, defaultValue)
    End Function


End Class
