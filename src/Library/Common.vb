Imports System.IO
Imports System.Web

Namespace Passwordstate

    Public Class Common

        ''' <summary>The site's styling, as a style element built from App_Themes/styling.css.</summary>
        Public Shared Function ReturnCSSStyling() As String
            Return "<style type=""text/css"">" & Environment.NewLine &
                File.ReadAllText(HttpContext.Current.Server.MapPath("~/App_Themes/styling.css")) &
                "</style>" & Environment.NewLine
        End Function

    End Class

End Namespace
