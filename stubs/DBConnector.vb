' Stand-in for the host's database object (DBConnector): the application's tables live in a
' DataSet that the host fills, and GetDataSet answers "SELECT cols FROM table [WHERE condition]"
' from it, the condition in DataTable.Select's syntax.
Imports System.Text.RegularExpressions

Namespace DBConnector
    Public Enum TrueFalseErrorType
        FALSE_ERROR = 0
        TRUE_ERROR = 1
        ERROR_ERROR = 2
    End Enum

    Public Class clsDBConnector
        Private _excError As Exception

        Public ReadOnly Property Tables As New DataSet

        Public Function GetDataSet(ByVal sSQL As String) As DataSet
            Try
                Dim mtcQuery As Match = Regex.Match(sSQL, "^\s*SELECT\s+(.+?)\s+FROM\s+(\w+)(?:\s+WHERE\s+(.+?))?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                If Not mtcQuery.Success Then Throw New NotSupportedException("Query not understood: " & sSQL)
                If Not Tables.Tables.Contains(mtcQuery.Groups(2).Value) Then Throw New DataException("No table " & mtcQuery.Groups(2).Value)
                Dim dtbSource As DataTable = Tables.Tables(mtcQuery.Groups(2).Value)
                Dim dtbResult As DataTable = dtbSource.Clone()
                For Each drwRow As DataRow In dtbSource.Select(mtcQuery.Groups(3).Value)
                    dtbResult.ImportRow(drwRow)
                Next
                Dim sColumns As String = mtcQuery.Groups(1).Value.Trim()
                If sColumns <> "*" Then
                    dtbResult = dtbResult.DefaultView.ToTable(False, Array.ConvertAll(sColumns.Split(","c), Function(s) s.Trim()))
                End If
                Dim dseResult As New DataSet
                dseResult.Tables.Add(dtbResult)
                Return dseResult
            Catch ex As Exception
                _excError = ex
                Return Nothing
            End Try
        End Function

        Public Function DatasetIsEmpty(ByVal dseData As DataSet) As TrueFalseErrorType
            If dseData Is Nothing Then Return TrueFalseErrorType.ERROR_ERROR
            If dseData.Tables.Count = 0 OrElse dseData.Tables(0).Rows.Count = 0 Then Return TrueFalseErrorType.TRUE_ERROR
            Return TrueFalseErrorType.FALSE_ERROR
        End Function

        Public Function GetErrorException() As Exception
            Return _excError
        End Function
    End Class
End Namespace
