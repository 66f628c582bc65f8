#Region "Incluir en header"

Imports System.Runtime.InteropServices
#End Region 'Incluir en header

''' <summary>
''' Wrapper over the kernel32 ANSI profile functions for reading and writing INI files.
''' </summary>
Public Class cIniArray

    Private Declare Ansi Function GetPrivateProfileSectionNames Lib "kernel32" Alias "GetPrivateProfileSectionNamesA" (ByVal lpszReturnBuffer As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Private Declare Ansi Function GetPrivateProfileSection Lib "kernel32" Alias "GetPrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, _
    ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Integer overload so 0 can be passed where Windows accepts a null key name.
    ''' </summary>
    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As Integer, ByVal lpDefault As String, _
    ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Passing 0 as the string sends a null pointer, which makes Windows delete the key instead of
    ''' writing a value.
    ''' </summary>
    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' A null key name makes Windows delete the whole section.
    ''' </summary>
    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As Integer, ByVal lpString As Integer, ByVal lpFileName As String) As Integer


    ''' <summary>
    ''' Shared by IniGetSection and IniGetSections and replaced on each call.
    ''' </summary>
    Private sBuffer As String

    Public Sub New()
    End Sub 'New

    Public Sub IniDeleteKey(ByVal sIniFile As String, ByVal sSection As String, Optional ByVal sKey As String = "")
        ' An empty key deletes the whole section, not a key with an empty name.
        If Len(sKey) = 0 Then 'there is no key
            WritePrivateProfileString(sSection, 0, 0, sIniFile)
        Else
            WritePrivateProfileString(sSection, sKey, 0, sIniFile)
        End If
    End Sub 'IniDeleteKey

    Public Sub IniDeleteSection(ByVal sIniFile As String, ByVal sSection As String)
        WritePrivateProfileString(sSection, 0, 0, sIniFile)
    End Sub 'IniDeleteSection

    ''' <summary>
    ''' The buffer holds 255 characters, so longer values come back truncated. A return of 0 yields
    ''' sDefault, so an empty value also gives the default.
    ''' </summary>
    Public Shared Function IniGet(ByVal sFileName As String, ByVal sSection As String, ByVal sKeyName As String, Optional ByVal sDefault As String = "") As String
        Dim sTemp As String
        Dim lRet As Integer
        'just initialize with a middling size
        sTemp = New String(Chr(0), 255)
        lRet = GetPrivateProfileString(sSection, sKeyName, sDefault, sTemp, Len(sTemp), sFileName)
        If lRet = 0 Then
            IniGet = sDefault
        Else
            IniGet = Left$(sTemp, lRet)
        End If
    End Function 'IniGet

    Public Sub IniWrite(ByVal sFileName As String, ByVal sSection As String, ByVal sKeyName As String, ByVal sValue As String)
        WritePrivateProfileString(sSection, sKeyName, sValue, sFileName)
    End Sub 'IniWrite

    ''' <summary>
    ''' Returns keys and values in alternating slots. Splitting on both null and "=" means a value
    ''' containing "=" adds an element and shifts every later pair.
    ''' </summary>
    Public Function IniGetSection(ByVal sFileName As String, ByVal sSection As String) As String()
        'Abstract:  Retrieve the contents of a Section.
        'Returns:   A string array - keys and values in alternate locations
        'Note:      I realize I have a potential line length problem if
        'lines exceed my max buffer here, but let's assume
        'my input file is under my control, and I can adjust.
        'Change the size of sBuffer here and in IniGetSections
        'if problems occur, though from the DOC's it looks like
        '32K is the max size for a section in both Win95 and NT
        'Explanatory Note:
        'I am going to have a Return Value of sReturn(), a dynamically
        'sized array.  This is for the benefit of VB programmers who
        'don't yet understand arrays or dynamically changing the
        'size of the last dimension in a ReDim Preserve situation.
        Dim sReturn(0) As String
        Dim lSize As Integer
        'initialize my fixed size buffer.
        sBuffer = New String(Chr(0), 32767)
        'Get all of the keys and values in this Section.
        lSize = GetPrivateProfileSection(sSection, sBuffer, sBuffer.Length, sFileName)
        ' A missing section or file leaves a one-element array whose element is Nothing, not an
        ' empty array.
        If lSize > 0 Then 'We have something in our section.
            'Set the buffer to the size we need
            'Remove the trailing null char
            sBuffer = sBuffer.Substring(0, lSize - 1)
            sBuffer = sBuffer.TrimEnd()
            'Keys and values are delimited by nulls,
            'Parse out our keys and values into our array
            sReturn = sBuffer.Split(ControlChars.NullChar, "="c)
        End If
        IniGetSection = sReturn
    End Function 'IniGetSection

    ''' <summary>
    ''' Returns section names in file order, with the same one-element result when there are none.
    ''' </summary>
    Public Function IniGetSections(ByVal sFileName As String) As String()
        Dim sReturn(0) As String
        Dim lSize As Integer
        'initialize my fixed size buffer.
        sBuffer = New String(Chr(0), 32767)
        'Get all of the section names.
        lSize = GetPrivateProfileSectionNames(sBuffer, sBuffer.Length, sFileName)
        If lSize > 0 Then 'We have something in our section.
            'Set the buffer to the size we need
            'remove the trailing null char
            sBuffer = sBuffer.Substring(0, lSize - 1)
            sBuffer = sBuffer.TrimEnd()
            'section names are delimited by nulls,
            sReturn = sBuffer.Split(ControlChars.NullChar)
        End If
        IniGetSections = sReturn
    End Function 'IniGetSections

    Public Shared Function AppPath(Optional ByVal backSlash As Boolean = False) As String
        AppPath = ""
        If backSlash Then AppPath &= "\"
    End Function 'AppPath

End Class 'cIniArray
