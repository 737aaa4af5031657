' Reads and writes INI files through the ANSI profile functions in Kernel32. Section names and
' section contents come back as null-separated text, which is split into a Collection or a list of
' key names. Single values are read into a 1024-character buffer and cut to the returned length.
' The Double, Boolean and Integer GPPS overloads pass their default as text to the String overload
' and convert its result back. Reads and writes switch the application culture to "en" so that
' numbers are converted with English formatting.
Imports System.Text
Public Module INIFILES

Private Declare Function GetPrivateProfileStringA Lib "Kernel32" (ByVal strSection As String, _
    ByVal strKey As String, ByVal strDefault As String, _
    ByVal strReturnedString As String, ByVal lngSize As Integer, _
    ByVal strFileNameName As String) As Integer

Private Declare Function WritePrivateProfileStringA Lib "Kernel32" (ByVal strSection As String, _
    ByVal strKey As String, ByVal strString As String, _
    ByVal strFileNameName As String) As Integer

Private Declare Function GetPrivateProfileSectionA Lib "Kernel32" (ByVal lpAppName As String, _
  ByVal lpszReturnBuffer As Byte(), _
  ByVal nSize As Integer, _
  ByVal lpFileName As String) As Integer

Private Declare Function GetPrivateProfileSectionNamesA Lib "kernel32" (ByVal lpReturnedString As String, _
ByVal nSize As Integer, _
ByVal lpFileName As String) As Integer

Public Function GetIniSectionList(ByVal inifile As String) As Collection
    ' Declare a string with 1024 buffer space
    Dim MyString As String = Space(1024)
    Dim MyReturn As Long, MyVar As String
    Dim MyStrings() As String
    Dim MyColl As New Collection
    MyReturn = GetPrivateProfileSectionNamesA(MyString, 1024, inifile)

    ' The names arrive as "a\0b\0" with a return of 4. Left keeps 3 characters, "a\0b", which
    ' splits into {"a","b"}. A return of 0 means there are no sections, and the collection stays
    ' empty.
    If MyReturn > 1 Then
       ' the first MyReturn characters are correct
        MyVar = Left$(MyString, MyReturn - 1)
        ' Split the result into array strings
        MyStrings = Split(MyVar, Chr(0))
        ' Loop it, as all items we find in the array must be added
        For Each MyVar In MyStrings
            MyColl.Add(MyVar) 'as key/value they aren't needed, only for references to the item.
        Next
    End If
    GetIniSectionList = MyColl
End Function

''' <summary>
''' Returns True only when the API reports success (a nonzero result). The culture is set before
''' CStr, so a Double 1.5 is written as "1.5".
''' </summary>
Function WPPS(ByVal filename As String, ByVal strSection As String, ByVal strKey As String, ByVal strValue As Object) As Boolean

    Try
        My.Application.ChangeCulture("en")
    Catch
        ' Used as a fallback when the "en" culture cannot be applied.
        My.Application.ChangeCulture("")
    End Try
    Dim strValor As String = CStr(strValue)
    If WritePrivateProfileStringA(strSection, strKey, strValor, filename) > 0 Then
        WPPS = True
        Exit Function
    End If
    WPPS = False
End Function

Function GPPS(ByVal fname As String, ByVal strSection As String, _
      ByVal strKey As String, ByVal strDefault As String) As String


    ' Longer values are truncated to fit this buffer. The return value counts the characters
    ' copied, so the Substring below drops the space padding. A missing key yields strDefault.
    Dim strTemp As String = Space(1024)
    Dim intStrLength As Integer = strTemp.Length()
    Dim intRtnValue As Integer = GetPrivateProfileStringA(strSection, strKey, strDefault, _
         strTemp, intStrLength, fname)
    Try
        My.Application.ChangeCulture("en")
    Catch
        My.Application.ChangeCulture("")
    End Try
    GPPS = strTemp.Substring(0, intRtnValue)
End Function

Function GPPS(ByVal fname As String, ByVal strSection As String, _
      ByVal strKey As String, ByVal SingleDefault As Double) As Double


    Try
        My.Application.ChangeCulture("en")
    Catch
        My.Application.ChangeCulture("")
    End Try
    ' CDbl throws if the stored text is not numeric.
    Return CDbl(GPPS(fname, strSection, strKey, CStr(SingleDefault)))
End Function
Function GPPS(ByVal fname As String, ByVal strSection As String, _
      ByVal strKey As String, ByVal BoolDefault As Boolean) As Boolean


    Return GPPS(fname, strSection, strKey, CStr(BoolDefault))
End Function

Function GPPS(ByVal fname As String, ByVal strSection As String, _
    ByVal strKey As String, ByVal IntDefault As Integer) As Integer


    Return GPPS(fname, strSection, strKey, CStr(IntDefault))

End Function

Public Function IniGetKeys(ByVal iniFile As String, ByVal category As String, Optional ByVal showErr As Boolean = False) As List(Of String)
    Dim keys As New List(Of String)
    Try
        ' The buffer is one byte longer than the size passed to the API.
        Dim key As Byte() = New Byte(10000000) {}
        GetPrivateProfileSectionA(category, key, 10000000, iniFile)
        ' "k1=v1\0k2=v2\0\0" plus unused zero bytes trims and splits into {"k1=v1","k2=v2"}.
        Dim keyVals As String() = Encoding.ASCII.GetString(key).Trim(Chr(0)).Split(Chr(0))
        Dim itm As String
        For Each itm In keyVals
            ' An entry without "=" makes IndexOf return -1, and Substring throws. An empty section
            ' gives {""} and fails the same way. The keys gathered so far are still returned.
            keys.Add(itm.Substring(0, itm.IndexOf("=")))
        Next
    Catch
        If showErr Then MyMessageBox.Show(GERAL.LANG, "IniGetKeys", Err.Description & vbCrLf & vbCrLf & _
               "File: " & iniFile & vbCrLf & _
                "Category: [" & category & "]", MessageBoxIcon.Error)
    End Try

    Return keys
End Function
End Module
