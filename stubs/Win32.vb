' Stand-ins for the Windows DLL calls that do not exist on this machine: SHGetFileInfo and
' ShellExecute (shell32.dll) and PathCompactPathEx (shlwapi.dll). Same names and signatures as
' the Declare lines they replace, so the program's calls stay as they are.
Imports System.IO

Module Win32

    ''' <summary>
    ''' Puts into psfi.hIcon a small icon for the file's type: a page with the extension on it.
    ''' </summary>
    Public Function SHGetFileInfo(ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
        Dim size As Integer = If((uFlags And SHGFI_SMALLICON) <> 0, 16, 32)
        Dim ext As String = Path.GetExtension(pszPath).TrimStart("."c).ToUpper()
        Using bmp As New Bitmap(size, size)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.Transparent)
                g.FillRectangle(Brushes.White, 1, 0, size - 3, size - 1)
                g.DrawRectangle(Pens.Gray, 1, 0, size - 3, size - 1)
                Using f As New Font(FontFamily.GenericSansSerif, size / 4.0F, GraphicsUnit.Pixel)
                    g.DrawString(Strings.Left(ext, 3), f, Brushes.Navy, 1, size \ 3)
                End Using
            End Using
            psfi.hIcon = bmp.GetHicon()
        End Using
        psfi.szTypeName = ext
        psfi.szDisplayName = Path.GetFileName(pszPath)
        Return New IntPtr(1)
    End Function

    ''' <summary>
    ''' Shortens pszSrc to fewer than cchMax characters by putting "..." in its middle, as the
    ''' shell does for a path shown in a narrow box.
    ''' </summary>
    Public Function PathCompactPathEx(ByRef pszOut As String, ByVal pszSrc As String, ByVal cchMax As Long, ByVal dwFlags As Long) As Long
        If pszSrc.Length < cchMax Then
            pszOut = pszSrc
            Return 1
        End If
        Dim fileName As String = Path.GetFileName(pszSrc)
        Dim keep As Integer = CInt(cchMax) - 1 - 3 - fileName.Length - 1
        If keep > 0 Then
            pszOut = pszSrc.Substring(0, keep) & "..." & Path.DirectorySeparatorChar & fileName
        Else
            pszOut = "..." & Strings.Right(fileName, CInt(cchMax) - 4)
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Hands the request on to the desktop's opener (xdg-open): an open request opens lpFile, and
    ''' the Windows open-with dialog (RUNDLL32 Shell32.dll,OpenAs_RunDLL file) opens the file it
    ''' names. Success is above 32.
    ''' </summary>
    Public Function ShellExecute(ByVal hWnd As IntPtr, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Long) As Long
        Const OpenAs As String = "OpenAs_RunDLL "
        Dim target As String = lpFile
        If Not lpParameters Is Nothing AndAlso lpParameters.Contains(OpenAs) Then
            target = lpParameters.Substring(lpParameters.IndexOf(OpenAs) + OpenAs.Length)
        End If
        Try
            Process.Start(New ProcessStartInfo("xdg-open", """" & target & """") With {.UseShellExecute = False})
            Return 42
        Catch ex As System.ComponentModel.Win32Exception
            Return 2
        End Try
    End Function

End Module
