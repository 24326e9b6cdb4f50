Imports System.IO

''' <summary>Where the tests and the checkout are.</summary>
Public Module TestPaths

    ''' <summary>The folder of the test assembly (not a shadow copy).</summary>
    Public ReadOnly Property TestDirectory As String
        Get
            Return Path.GetDirectoryName(New Uri(GetType(TestPaths).Assembly.CodeBase).LocalPath)
        End Get
    End Property

    ''' <summary>The root of the checkout: the first folder above the tests that holds TalriRel.sln.</summary>
    Public ReadOnly Property RepoRoot As String
        Get
            Dim folder = New DirectoryInfo(TestDirectory)
            While folder IsNot Nothing
                If File.Exists(Path.Combine(folder.FullName, "TalriRel.sln")) Then Return folder.FullName
                folder = folder.Parent
            End While
            Throw New DirectoryNotFoundException($"No checkout with TalriRel.sln above {TestDirectory}.")
        End Get
    End Property

    ''' <summary>A path inside the checkout, from a relative path with forward slashes.</summary>
    Public Function RepoPath(relative As String) As String
        Return Path.Combine(RepoRoot, relative.Replace("/"c, Path.DirectorySeparatorChar))
    End Function

End Module
