' Stand-in for the maker's CLRUtility library, which no registry serves: only the members that
' ClsWebInventory calls.
Imports System.Globalization

Namespace CLRUtility
    Public Class Utilitys

        ''' <summary>
        ''' The quoted MySQL DATE literal of value, such as '2026-12-15', under any culture.
        ''' </summary>
        Public Shared Function FormatDate(ByVal value As Date) As String
            Return value.ToString("\'yyyy-MM-dd\'", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' The quoted MySQL DATETIME literal of value, such as '2026-12-15 08:30:00', under any culture.
        ''' </summary>
        Public Shared Function FormatDateTime(ByVal value As Date) As String
            Return value.ToString("\'yyyy-MM-dd HH:mm:ss\'", CultureInfo.InvariantCulture)
        End Function

    End Class
End Namespace
