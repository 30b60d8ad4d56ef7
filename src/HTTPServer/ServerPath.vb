' Base for served files and directories. The constructor fixes the library, the file-system entry,
' the URL path, the name and a "new" date, and the extension and parent names are derived from
' those on request. NameComparer supplies the natural order used to sort directory listings, and
' ToHRef turns a library-relative path into a URL path.
Namespace HTTPServer
Public MustInherit Class ServerPath
    ''' <summary>
    ''' Names are first made lower-case, hiragana and full-width, so case, kana kind and width do
    ''' not change the order. Runs of digits compare by value: the shorter run is left-padded with
    ''' zeros, so "file9" against "file10" compares "09" with "10" and file9 comes first.
    ''' </summary>
    Public Class NameComparer
        Implements System.Collections.IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim x1 As String = StrConv(CType(x, ServerPath).Name, VbStrConv.Lowercase Or VbStrConv.Hiragana Or VbStrConv.Wide)
            Dim y1 As String = StrConv(CType(y, ServerPath).Name, VbStrConv.Lowercase Or VbStrConv.Hiragana Or VbStrConv.Wide)
            Do
                Dim index As Integer = 0
                Dim length As Integer = Math.Min(x1.Length, y1.Length)
                Do
                    If index >= length Then
                        ' When one name is a prefix of the other, the shorter sorts first.
                        If x1.Length = y1.Length Then Return 0 ' x == y
                        Return CInt(IIf(x1.Length > y1.Length, 1, -1)) ' x>y or x<y
                    End If
                    If Char.IsDigit(x1.Chars(index)) AndAlso Char.IsDigit(y1.Chars(index)) Then
                        Dim xIndexEX As Integer = index + 1
                        Do Until xIndexEX >= x1.Length OrElse Char.IsDigit(x1.Chars(xIndexEX)) = False
                            xIndexEX += 1
                        Loop
                        ' Narrow turns the widened digits back to ASCII so the padding zeros match
                        ' them.
                        Dim xd As String = StrConv(x1.Substring(index, xIndexEX - index), VbStrConv.Narrow)
                        Dim yIndexEX As Integer = index + 1
                        Do Until yIndexEX >= y1.Length OrElse Char.IsDigit(y1.Chars(yIndexEX)) = False
                            yIndexEX += 1
                        Loop
                        Dim yd As String = StrConv(y1.Substring(index, yIndexEX - index), VbStrConv.Narrow)
                        If xIndexEX < yIndexEX Then
                            xd = xd.PadLeft(yIndexEX - index, "0"c)
                        ElseIf xIndexEX > yIndexEX Then
                            yd = yd.PadLeft(xIndexEX - index, "0"c)
                        End If
                        Dim result As Integer = String.Compare(xd, yd)
                        If result <> 0 Then Return result
                        ' After equal digit runs both names are cut past their runs and the scan
                        ' restarts at index 0, e.g. "a01b" against "a1c" goes on with "b" against
                        ' "c".
                        x1 = x1.Substring(xIndexEX)
                        y1 = y1.Substring(yIndexEX)
                        Exit Do
                    ElseIf x1.Chars(index) <> y1.Chars(index) Then
                        ' The first differing character decides, compared as one-character
                        ' strings.
                        Return String.Compare(x1.Chars(index).ToString, y1.Chars(index).ToString)
                    End If
                    index += 1
                Loop
            Loop
        End Function
    End Class
    Public Shared DefaultNameComparer As New ServerPath.NameComparer

    Protected Sub New(ByVal libraryValue As Server.Library, ByVal infoValue As IO.FileSystemInfo, Optional ByVal newDateValue As DateTime = #12:00:00 AM#)
        Me.Library = libraryValue
        Me.Info = infoValue
        ' With no date given, the later of last-write and creation time is used, e.g. a file
        ' created at 10:00 that still carries a 09:00 write time gets 10:00.
        If newDateValue <> Nothing Then
            Me.NewDate = newDateValue
        Else
            Me.NewDate = CType(IIf(infoValue.LastWriteTime.Ticks > infoValue.CreationTime.Ticks, infoValue.LastWriteTime, infoValue.CreationTime), Date)
        End If
        ' The library name plus the part below the library folder, e.g. library "docs" at c:\share
        ' and file c:\share\a\x#1.txt gives "docs\a\x#1.txt", which ToHRef makes
        ' "docs/a/x%231.txt".
        Dim hrefPath As String = libraryValue.Name & infoValue.FullName.Substring(libraryValue.FolderPath.Length)
        Me.HRef = ServerPath.ToHRef(hrefPath.Trim(MyPath.Sep))
        Me.Name = infoValue.Name
    End Sub
    Public ReadOnly Library As Server.Library
    Public ReadOnly Info As IO.FileSystemInfo
    Public ReadOnly HRef As String
    Public ReadOnly Name As String
    Public ReadOnly NewDate As DateTime

    Protected pExtensionLower As String = Nothing
    ''' <summary>
    ''' Text after the last dot, lower-cased and computed once, e.g. "a.tar.GZ" gives "gz"; a name
    ''' with no dot gives "".
    ''' </summary>
    Public ReadOnly Property ExtensionLower() As String
        Get
            If pExtensionLower Is Nothing Then
                Dim index As Integer = Me.Name.LastIndexOf(".")
                If index = -1 Then
                    pExtensionLower = ""
                Else
                    pExtensionLower = Me.Name.Substring(index + 1).ToLower
                End If
            End If
            Return pExtensionLower
        End Get
    End Property
    Protected pParentHRef As String = Nothing
    ''' <summary>
    ''' HRef up to its last "/", e.g. "docs/a/x.txt" gives "docs/a"; a top-level entry gives "".
    ''' </summary>
    Public ReadOnly Property ParentHRef() As String
        Get
            If Me.pParentHRef Is Nothing Then
                Dim index As Integer = Me.HRef.LastIndexOf("/")
                If index = -1 Then
                    pParentHRef = ""
                Else
                    pParentHRef = Me.HRef.Substring(0, index)
                End If
            End If
            Return pParentHRef
        End Get
    End Property
    Protected pParentName As String = Nothing
    ''' <summary>
    ''' The last segment of ParentHRef, e.g. "docs/a" gives "a" and "docs" gives "docs".
    ''' </summary>
    Public ReadOnly Property ParentName() As String
        Get
            If Me.pParentName Is Nothing Then
                Dim index As Integer = Me.ParentHRef.LastIndexOf("/")
                If index = -1 Then
                    Return Me.ParentHRef
                Else
                    Return Me.ParentHRef.Substring(index + 1)
                End If
            Else
                Return pParentName
            End If
        End Get
    End Property

    Public Shared Function ToHRef(ByVal path As String) As String
        ' Besides the separators, only '%', '#', '&' and '+' are escaped. "a#b" becomes "a%23b".
        ' '%' goes first, so the escapes added after it stay as they are.
        Return path.Trim(MyPath.Sep).Replace(MyPath.Sep, "/"c).Replace("%", "%25").Replace("#", "%23").Replace("&", "%26").Replace("+", "%2B")
    End Function
End Class
End Namespace
