' Keeps an INI settings file and an in-memory copy of it in step, using the IniParser library. If
' the file is missing, the constructor writes one with section DEBUG and key ON set to "0", then
' loads it. loadSettings reads the file into parsedData. getSetting reads from parsedData, and
' saveSetting changes it and then writes the whole copy back to disk. When the file already
' exists, parsedData stays empty until loadSettings is called.
Imports IniParser
Imports System.IO
Public Class linkSettings

    Private i_parsedData As IniData
    Private i_tempParsedData As IniData
    Private i_parser As FileIniDataParser

    Private s_settingsPath As String
    Private s_fileName As String

    Sub New(ByVal settingsPath As String, ByVal settingsFileName As String)
        ' Starts empty, so lookups made before the first load find no sections.
        parsedData = New IniData()
        parser = New FileIniDataParser()

        thisSettingsPath = settingsPath
        thisFileName = settingsFileName

        Try
            If Not File.Exists(settingsPath & "\" & settingsFileName) Then

                ' A separate IniData holds the default content, so parsedData is filled only by
                ' reading the written file back.
                tempParsedData = New IniData()

                tempParsedData.Sections.AddSection("DEBUG")

                tempParsedData("DEBUG").AddKey("ON", "0")

                parser.SaveFile(settingsPath & "\" & settingsFileName, tempParsedData)

                loadSettings()

            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub


    Public Sub loadSettings()
        Try
            parsedData = parser.LoadFile(thisSettingsPath & "\" & thisFileName)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub deleteSettingsFile()
        Try
            File.Delete(thisSettingsPath & "\" & thisFileName)
            parsedData = Nothing
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub saveSetting(ByVal section As String, ByVal settingName As String, ByVal value As String)
        ' The section and key are created first when missing, so the assignment below has a
        ' target. Any failure is discarded without a signal, including parsedData being Nothing
        ' after deleteSettingsFile.
        Try

            If Not parsedData.Sections.ContainsSection(section.ToString) Then
                parsedData.Sections.AddSection(section.ToString)
            End If


            If Not parsedData(section.ToString).ContainsKey(settingName.ToString) Then
                parsedData(section.ToString).AddKey(settingName.ToString)
            End If

            parsedData(section.ToString)(settingName.ToString) = value

            ' Each call rewrites the entire file from parsedData, so other loaded values are kept
            ' on disk.
            parser.SaveFile(thisSettingsPath & "\" & thisFileName, parsedData)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Looks in section first, then in defaultSection. For example, if section "A" lacks key "x",
    ''' defaultSection is "DEBUG" and DEBUG has x=1, the result is "1". No match or any error gives
    ''' an empty string.
    ''' </summary>
    Public Function getSetting(ByVal section As String, ByVal settingName As String, Optional ByVal defaultSection As String = Nothing)
        Dim return_value As String = ""

        Try

            If parsedData.Sections.ContainsSection(section) Then
                If parsedData(section).ContainsKey(settingName) Then
                    return_value = parsedData(section)(settingName)
                ElseIf Not defaultSection Is Nothing Then
                    If parsedData(defaultSection).ContainsKey(settingName) Then
                        return_value = parsedData(defaultSection)(settingName)
                    End If
                End If
            Else
                If Not defaultSection Is Nothing Then
                    If parsedData(defaultSection).ContainsKey(settingName) Then
                        return_value = parsedData(defaultSection)(settingName)
                    End If
                End If
            End If


        Catch ex As Exception

        End Try

        Return return_value
    End Function

    ''' <summary>
    ''' In-memory settings shared by every read and write, and replaced wholesale by loadSettings.
    ''' </summary>
    Property parsedData() As IniData
        Get
            Return i_parsedData
        End Get
        Set(ByVal value As IniData)
            i_parsedData = value
        End Set
    End Property


    Property tempParsedData() As IniData
        Get
            Return i_tempParsedData
        End Get
        Set(ByVal value As IniData)
            i_tempParsedData = value
        End Set
    End Property

    Property parser() As FileIniDataParser
        Get
            Return i_parser
        End Get
        Set(ByVal value As FileIniDataParser)
            i_parser = value
        End Set
    End Property

    ''' <summary>
    ''' Every method joins this folder to thisFileName with a backslash to form the file path.
    ''' </summary>
    Property thisSettingsPath() As String
        Get
            Return s_settingsPath
        End Get
        Set(ByVal value As String)
            s_settingsPath = value
        End Set
    End Property

    Property thisFileName() As String
        Get
            Return s_fileName
        End Get
        Set(ByVal value As String)
            s_fileName = value
        End Set
    End Property

End Class
