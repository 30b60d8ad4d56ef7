' Splits path strings into directory, file name and root using the platform separators, working
' only on the text and never on the file system. GetDirectoryName and GetPathRoot share one
' sequence: count the leading separators to detect a UNC-style root, collapse later runs of
' separators, trim more than two leading separators to two, then locate where the root ends.
' Contains compares two paths as text.
Imports System.Text

Public Class MyPath
    Public Shared ReadOnly Sep As Char = System.IO.Path.DirectorySeparatorChar

    ''' <summary>
    ''' Returns the text before the last separator, or the root when that separator is the one
    ''' ending the root: "c:\blah\x" gives "c:\blah", "c:\blah" gives "c:\", and "abc" gives an
    ''' empty string.
    ''' </summary>
    Public Shared Function GetDirectoryName(ByVal path As String) As String
        '具体分析：如果参数是Nothing，返回Nothing；否则，将字符串参数path保存到stringbuilder对象中，以进行进一步的判断
        If path Is Nothing Then Return Nothing
        Dim sepChar As Char = System.IO.Path.DirectorySeparatorChar
        Dim sb As New StringBuilder(path, path.Length)
        Dim i As Integer = 0
        While (i < sb.Length AndAlso sb(i) = sepChar)
            i += 1
        End While
        Dim rootLen As Integer = i '测试C#中的UNC路径，此刻会得到开头\的个数
        '测试C#中的UNC路径，如果路径形如\\unc-server\unc-share\blah，rootlen就是2
        '测试C#中的路径，如果是c:\blah或普通字符串，则i==0起循环就结束。

        '这段语句最终会将sb(所代表的路径字符串)中的连续的除了第一个以外的分隔符都删除。
        i = rootLen + 1
        ' Collapses each later run of separators to one, so "a\\\b" becomes "a\b". The scan starts
        ' past the leading run, which keeps the UNC prefix intact.
        While i < sb.Length
            If sb(i) = sepChar Then
                Dim j As Integer = i + 1
                While (j < sb.Length AndAlso (sb(j) = sepChar))
                    j += 1
                End While
                If j - i >= 2 Then
                    sb.Remove(i + 1, j - i - 1)
                End If
            End If
            i += 1
        End While

        ' Shortens a leading run longer than two to exactly two, so "\\\\srv" is treated like
        ' "\\srv".
        If (rootLen > 2) Then sb.Remove(0, rootLen - 2)

        Dim doubleSlashes As Integer
        ' For a UNC root, the boundary is the second separator found from index 2 on, ending
        ' "\\server\share". Otherwise it is the first separator. When no such separator exists,
        ' the For loop leaves the index at sb.Length.
        If rootLen >= 2 Then
            doubleSlashes = 2
            Dim count As Integer = 0
            For doubleSlashes = 2 To sb.Length - 1
                If sb(doubleSlashes) = sepChar Then
                    count += 1
                    If count >= 2 Then
                        Exit For
                    End If
                End If
            Next
        Else '如果非UNC
            doubleSlashes = 0
            For doubleSlashes = 0 To sb.Length - 1
                If sb(doubleSlashes) = sepChar Then
                    Exit For
                End If
            Next
        End If
        ' Find last slash. It must be after doubleSlashes value...
        Dim lastSlash As Integer
        For lastSlash = sb.Length - 1 To 0 Step -1
            If sb(lastSlash) = sepChar Then Exit For
        Next
        ' lastSlash ends at -1 when there is no separator, so a bare name returns an empty string.
        If lastSlash < doubleSlashes Then Return ""
        If lastSlash = doubleSlashes Then
            ' If there is no directory (like \\server\myFolder)or \, return
            ' the root as the directory name...
            If rootLen < 2 Then
                doubleSlashes += 1
                If doubleSlashes > sb.Length Then doubleSlashes = sb.Length
            End If
            Return sb.ToString(0, doubleSlashes)
        End If
        Return sb.ToString(0, lastSlash)
    End Function

    ''' <summary>
    ''' Returns the text after the last directory or volume separator, or the whole string if
    ''' neither occurs. On Windows, "c:file" gives "file".
    ''' </summary>
    Public Shared Function GetFileName(ByVal path As String) As String
        If path Is Nothing Then Return Nothing
        Dim indexSlash As Integer
        Dim seps(1) As Char
        seps(0) = MyPath.Sep
        seps(1) = System.IO.Path.VolumeSeparatorChar
        indexSlash = path.LastIndexOfAny(seps)
        If (indexSlash = -1) Then
            Return path
        Else
            Return path.Substring(indexSlash + 1)
        End If
    End Function

    ''' <summary>
    ''' Normalizes separators as GetDirectoryName does, then cuts at the end of the root. UNC paths
    ''' give "\\server\share", others run through the first separator ("c:\x" gives "c:\"), and a
    ''' string without a separator is returned whole.
    ''' </summary>
    Public Shared Function GetPathRoot(ByVal path As String) As String
        If path Is Nothing Then Return Nothing
        Dim sepChar As Char = MyPath.Sep
        Dim rootLen As Integer
        Dim i As Integer
        Dim j As Integer
        Dim builder As New StringBuilder(path, path.Length)
        rootLen = 0
        While (rootLen < builder.Length) AndAlso (builder(rootLen) = sepChar)
            rootLen += 1
        End While
        i = rootLen + 1
        While i < builder.Length
            If builder.Chars(i) = sepChar Then
                j = i + 1
                While (j < builder.Length) AndAlso (builder.Chars(j) = sepChar)
                    j += 1
                End While
                If ((j - i) >= 2) Then
                    builder.Remove(i + 1, (j - i) - 1)
                End If
            End If
            i += 1
        End While
        If (rootLen > 2) Then
            builder.Remove(0, rootLen - 2)
        End If
        If (rootLen >= 2) Then
            i = 2
            Dim count As Integer = 0
            While i < builder.Length
                If (builder.Chars(i) = sepChar) Then
                    count += 1
                    If (count >= 2) Then
                        Exit While
                    End If
                End If
                i += 1
            End While
        Else
            i = 0
            While i < builder.Length
                If builder(i) = sepChar Then
                    Exit While
                End If
                i += 1
            End While
            i += 1
            If i > builder.Length Then
                i = builder.Length
            End If
        End If
        Return builder.ToString(0, i)
    End Function

    '表示path是否包含了subPath
    Public Shared Function Contains(ByVal path As String, ByVal subPath As String) As Boolean
        ' Appending the separator stops "C:\ab" from matching path "C:\a". The match ignores case,
        ' and a subPath equal to path without a trailing separator gives False.
        Return subPath.StartsWith(IIf(path.EndsWith(Sep), path, path & Sep), True, Nothing)
    End Function
End Class
