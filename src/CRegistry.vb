' Wraps Microsoft.Win32 registry access behind a RootKey selector, so callers read, test, create
' and write keys without holding RegistryKey objects. Each method maps the enum to a root hive
' with the same Select Case, opens the subkey, and closes the handle in a Finally block. Failures
' are absorbed: reads fall back to the caller's default, and the other methods return False.
' SetValue depends on CreateKey to build a missing path, then reopens it for writing.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32

Public Class CRegistry
    ''' <summary>
    ''' The numeric values are used only inside this class's Select Case blocks. HKEY_CLASSES_ROOT
    ''' has no case in any method, so it leaves RegKey as Nothing.
    ''' </summary>
    Public Enum RootKey As Integer
        ' ####################################
        ' Converts to the Registry Root Keys ##
        ' ####################################

        HKEY_CURRENT_USER = 0
        HKEY_LOCAL_MACHINE = 1
        HKEY_CLASSES_ROOT = 2
        HKEY_USERS = 3
        HKEY_CURRENT_CONFIG = 4
    End Enum

    ''' <summary>
    ''' A missing entry yields DefaultValue through GetValue's default argument. A missing key
    ''' leaves RegKey Nothing, the member call throws, and the Catch returns DefaultValue.
    ''' Non-string data is turned into text with ToString, so a DWORD holding 5 comes back as "5".
    ''' </summary>
    Public Function GetValueString(ByVal Key As RootKey, ByVal SubKey As String, ByVal Entry As String, ByVal DefaultValue As String) As Object
        ' #################################################################
        ' Reads a string from the Registry. On error, the default value ##
        ' is returned ##
        ' #################################################################
        Dim Value As Object
        Dim RegKey As RegistryKey = Nothing

        Try
            Select Case Key
                Case RootKey.HKEY_CURRENT_USER
                    RegKey = Registry.CurrentUser.OpenSubKey(SubKey)

                Case RootKey.HKEY_LOCAL_MACHINE
                    RegKey = Registry.LocalMachine.OpenSubKey(SubKey)

                Case RootKey.HKEY_USERS
                    RegKey = Registry.Users.OpenSubKey(SubKey)

                Case RootKey.HKEY_CURRENT_CONFIG
                    RegKey = Registry.CurrentConfig.OpenSubKey(SubKey)
            End Select

            ' GetValue with a default returns DefaultValue itself when the entry is absent, so
            ' ToString then simply copies it.
            Value = RegKey.GetValue(Entry, DefaultValue).ToString
            Return Value

        Catch ex As Exception
            Value = DefaultValue
            Return Value
        Finally
            If RegKey IsNot Nothing Then RegKey.Close()
        End Try

    End Function

    ''' <summary>
    ''' Works the same way as GetValueString, but the result passes through CInt.
    ''' </summary>
    Public Function GetValueInt(ByVal Key As RootKey, ByVal SubKey As String, ByVal Entry As String, ByVal DefaultValue As Integer) As Integer
        ' ##################################################################
        ' Reads a Integer value from the Registry. On error, the default ##
        ' value will be returned ##
        ' ##################################################################
        Dim Value As Integer
        Dim RegKey As RegistryKey = Nothing

        Try
            Select Case Key
                Case RootKey.HKEY_CURRENT_USER
                    RegKey = Registry.CurrentUser.OpenSubKey(SubKey)

                Case RootKey.HKEY_LOCAL_MACHINE
                    RegKey = Registry.LocalMachine.OpenSubKey(SubKey)

                Case RootKey.HKEY_USERS
                    RegKey = Registry.Users.OpenSubKey(SubKey)

                Case RootKey.HKEY_CURRENT_CONFIG
                    RegKey = Registry.CurrentConfig.OpenSubKey(SubKey)
            End Select

            ' CInt accepts a DWORD or a numeric string such as "12". Text such as "abc" or binary
            ' data throws, and the Catch returns DefaultValue.
            Value = CInt(RegKey.GetValue(Entry, DefaultValue))
            Return Value
        Catch ex As Exception
            Value = DefaultValue
            Return Value
        Finally
            If RegKey IsNot Nothing Then RegKey.Close()
        End Try

    End Function

    ''' <summary>
    ''' OpenSubKey returns Nothing for an absent path. That case and any exception, such as denied
    ''' access, both yield False.
    ''' </summary>
    Public Function KeyExists(ByVal Key As RootKey, ByVal SubKey As String) As Boolean
        ' ########################################
        ' Returns whether the given key exists ##
        ' ########################################

        Dim RegKey As RegistryKey = Nothing

        Try

            Select Case Key
                Case RootKey.HKEY_CURRENT_USER
                    RegKey = Registry.CurrentUser.OpenSubKey(SubKey)

                Case RootKey.HKEY_LOCAL_MACHINE
                    RegKey = Registry.LocalMachine.OpenSubKey(SubKey)

                Case RootKey.HKEY_USERS
                    RegKey = Registry.Users.OpenSubKey(SubKey)

                Case RootKey.HKEY_CURRENT_CONFIG
                    RegKey = Registry.CurrentConfig.OpenSubKey(SubKey)
            End Select

            If Not (RegKey Is Nothing) Then
                Return True

            Else
                Return False

            End If

        Catch ex As Exception
            Return False
        Finally
            If RegKey IsNot Nothing Then RegKey.Close()
        End Try

    End Function

    ''' <summary>
    ''' CreateSubKey opens the key if it already exists, so calling this on an existing path also
    ''' returns True.
    ''' </summary>
    Public Function CreateKey(ByVal Key As RootKey, ByVal SubKey As String) As Boolean
        ' ################################
        ' Creates a new key ##
        ' Returns: Success or failure ##
        ' ################################

        Dim RegKey As RegistryKey = Nothing

        Try

            ' For HKEY_CLASSES_ROOT no branch runs and nothing throws, so the method returns True
            ' without creating anything.
            Select Case Key
                Case RootKey.HKEY_CURRENT_USER
                    RegKey = Registry.CurrentUser.CreateSubKey(SubKey)

                Case RootKey.HKEY_LOCAL_MACHINE
                    RegKey = Registry.LocalMachine.CreateSubKey(SubKey)

                Case RootKey.HKEY_USERS
                    RegKey = Registry.Users.CreateSubKey(SubKey)

                Case RootKey.HKEY_CURRENT_CONFIG
                    RegKey = Registry.CurrentConfig.CreateSubKey(SubKey)
            End Select

            ' Success only means no exception was thrown; the returned key is closed, not kept.
            Return True

        Catch ex As Exception
            Return False
        Finally
            If RegKey IsNot Nothing Then RegKey.Close()
        End Try

    End Function

    ''' <summary>
    ''' The key is opened writable; RegistryKey.SetValue picks the stored kind from the value's
    ''' type, so an Integer becomes a DWORD and a String a string value.
    ''' </summary>
    Public Function SetValue(ByVal Key As RootKey, ByVal SubKey As String, ByVal Item As String, ByVal Value As Object, ByVal CreateIfNotExist As Boolean) As Boolean
        ' ############################################
        ' Writes to the regsitry, creating the key if ##
        ' necessary (Synonymous with CreateKey) ##
        ' ############################################

        Dim RegKey As RegistryKey = Nothing

        Try
            Select Case Key
                Case RootKey.HKEY_CURRENT_USER
                    RegKey = Registry.CurrentUser.OpenSubKey(SubKey, True)

                Case RootKey.HKEY_LOCAL_MACHINE
                    RegKey = Registry.LocalMachine.OpenSubKey(SubKey, True)

                Case RootKey.HKEY_USERS
                    RegKey = Registry.Users.OpenSubKey(SubKey, True)

                Case RootKey.HKEY_CURRENT_CONFIG
                    RegKey = Registry.CurrentConfig.OpenSubKey(SubKey, True)
            End Select

            ' A missing key is turned into an exception so both "not found" and open failures go
            ' down the same Catch path that may create the key.
            If RegKey Is Nothing Then Throw New System.IO.IOException("Registry key not found")

        Catch ex As Exception
            If CreateIfNotExist Then
                ' After creation the key must be reopened, because CreateKey closes the handle it
                ' got.
                If CreateKey(Key, SubKey) Then
                    Try
                        Select Case Key
                            Case RootKey.HKEY_CURRENT_USER
                                RegKey = Registry.CurrentUser.OpenSubKey(SubKey, True)

                            Case RootKey.HKEY_LOCAL_MACHINE
                                RegKey = Registry.LocalMachine.OpenSubKey(SubKey, True)

                            Case RootKey.HKEY_USERS
                                RegKey = Registry.Users.OpenSubKey(SubKey, True)

                            Case RootKey.HKEY_CURRENT_CONFIG
                                RegKey = Registry.CurrentConfig.OpenSubKey(SubKey, True)
                        End Select

                    Catch exc As Exception
                        Return False
                    End Try
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Try

        ' If the reopen still gave Nothing, this call throws and the method returns False; Finally
        ' closes whichever handle was opened.
        Try
            RegKey.SetValue(Item, Value)
            Return True
        Catch ex As Exception
            Return False
        Finally
            If RegKey IsNot Nothing Then RegKey.Close()
        End Try

    End Function
End Class
