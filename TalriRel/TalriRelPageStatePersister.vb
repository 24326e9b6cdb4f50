Imports Microsoft.VisualBasic
Imports System.Web.UI 
Imports System.Web.HttpContext

''' <summary>
''' Declares an empty class with no members, so it holds no page state.
''' </summary>
Public Class TalriRelPageStatePersister

End Class
