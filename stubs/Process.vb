' Stand-in for the desktop shell's "open", that is Process.Start with UseShellExecute. Debian's
' Mono 6.8 finds xdg-open on PATH for it but then reports failure without running it, so the
' program's unqualified Process binds to this class: a shell-execute start hands the document,
' folder, web address or mailto: to xdg-open (stubs/xdg-open); all else is the framework's Process.
Friend Class Process
    Inherits System.Diagnostics.Process

    Friend Shared Shadows Function Start(fileName As String) As Process
        Dim opened As New Process
        opened.StartInfo.FileName = fileName
        opened.Start()
        Return opened
    End Function

    Friend Shadows Function Start() As Boolean
        If StartInfo.UseShellExecute Then
            ' one argument, quoted as the shell would read it
            StartInfo.Arguments = """" & StartInfo.FileName.Replace("\", "\\").Replace("""", "\""") & """"
            StartInfo.FileName = "xdg-open"
            StartInfo.UseShellExecute = False
        End If
        Return MyBase.Start()
    End Function
End Class
