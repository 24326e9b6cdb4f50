' Stand-in for ASP.NET Web Optimization (System.Web.Optimization), which no package registry here serves.
' It keeps the bundles the application registers: each bundle's virtual path and the files it includes,
' in the order given. It does not minify or serve them.

Namespace System.Web.Optimization

    ''' <summary>
    ''' A named group of files, addressed by a virtual path.
    ''' </summary>
    Public MustInherit Class Bundle
        Private ReadOnly _files As New List(Of String)

        Protected Sub New(virtualPath As String)
            Me.Path = virtualPath
        End Sub

        ''' <summary>The virtual path the bundle is addressed by.</summary>
        Public ReadOnly Property Path As String

        ''' <summary>The virtual paths of the files in the bundle, in the order they were included.</summary>
        Public ReadOnly Property Files As IList(Of String)
            Get
                Return _files.AsReadOnly()
            End Get
        End Property

        ''' <summary>
        ''' Adds files to the bundle; a path already in it is not added twice.
        ''' </summary>
        Public Function Include(ParamArray virtualPaths As String()) As Bundle
            For Each virtualPath As String In virtualPaths
                If Not _files.Contains(virtualPath, StringComparer.OrdinalIgnoreCase) Then _files.Add(virtualPath)
            Next
            Return Me
        End Function
    End Class

    ''' <summary>A bundle of script files.</summary>
    Public Class ScriptBundle
        Inherits Bundle
        Public Sub New(virtualPath As String)
            MyBase.New(virtualPath)
        End Sub
    End Class

    ''' <summary>A bundle of style sheets.</summary>
    Public Class StyleBundle
        Inherits Bundle
        Public Sub New(virtualPath As String)
            MyBase.New(virtualPath)
        End Sub
    End Class

    ''' <summary>
    ''' The registered bundles, one per virtual path: adding a bundle for a path replaces the one before it.
    ''' </summary>
    Public Class BundleCollection
        Inherits System.Collections.ObjectModel.KeyedCollection(Of String, Bundle)

        Public Sub New()
            MyBase.New(StringComparer.OrdinalIgnoreCase)
        End Sub

        Protected Overrides Function GetKeyForItem(item As Bundle) As String
            Return item.Path
        End Function

        Public Shadows Sub Add(item As Bundle)
            If Contains(item.Path) Then Remove(item.Path)
            MyBase.Add(item)
        End Sub
    End Class

    ''' <summary>
    ''' The application's bundles.
    ''' </summary>
    Public NotInheritable Class BundleTable
        Private Sub New()
        End Sub

        ''' <summary>The bundles registered at application start.</summary>
        Public Shared ReadOnly Property Bundles As New BundleCollection

        ''' <summary>Whether pages ask for the bundles rather than each file.</summary>
        Public Shared Property EnableOptimizations As Boolean
    End Class

End Namespace
