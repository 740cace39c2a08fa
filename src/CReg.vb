' Decides the add-in's license and trial state from values stored under a HKEY_CLASSES_ROOT subkey
' whose name is held in CKey. The constructor must run first because it sets CKey and clave, the
' expected license value, and every check reads them. IslicensedVersion1 compares value L,
' FinishedTri inspects value Sec, ExpireTimeTri ages the date in value T, and Enabledx1 combines
' these checks. SetMgWin7WinV1 picks a user message from the same T value. Most registry errors
' are swallowed, so a failing check falls back to its default False or Nothing.
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Security.AccessControl
Imports System.Security.Principal
Public Class CReg
    Public clave As String
    Public CKey As String
    Public Const NAMEADDIN = "Conditional Formatting for Excel"
    Const REGKEY_REFUND_1 = "XECF-1-5-21-3790850702"
    Const REGKEY_REFUND_2 = "XECF-1-5-21-3790850702"
    Const REGKEY_REFUND_11 = "XECF-1-5-21-3790850702"
    Const REGKEY_REFUND_21 = "XECF-1-5-21-3790850702"
    Const REFUND_VALUE_RETURN = " JABS. XCF15213790850702.XCF"

    Sub New()
        clave = "DAVLVVMESDPDHESSECAMSCIDVVVMFGHSS"
        CKey = "cmdXCF.13"
    End Sub


    ''' <summary>
    ''' Opens the subkey as writable, so a missing key and denied write access both end in the catch
    ''' and return False. Value is only assigned on success, and a missing value name assigns
    ''' Nothing.
    ''' </summary>
    Public Shared Function ReadValue(ByVal ParentKey As Microsoft.Win32.RegistryKey, ByVal SubKey As String, ByVal ValueName As String, ByRef Value As Object) As Boolean
        Try
            Dim key As Microsoft.Win32.RegistryKey = ParentKey.OpenSubKey(SubKey, True)

            If key Is Nothing Then Throw New System.Exception("La Key del registro no existe")

            Value = key.GetValue(ValueName)
            key.Close()
            ReadValue = True

        Catch ex As System.Exception
            ReadValue = False
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the license check fails and either the Sec marker or the trial age
    ''' check returns True. Every other path leaves the default False.
    ''' </summary>
    Public Function Enabledx1() As Boolean
        If IslicensedVersion1() Then


        Else

            If FinishedTri() Then
                Enabledx1 = True
            End If

            If ExpireTimeTri() Then
                Enabledx1 = True
            End If

        End If
    End Function

    Public Function IslicensedVersion1() As Boolean
        On Error Resume Next

        Dim Registro As String
        Registro = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\" & CKey, "L", Nothing)


        ' A missing L value reads as Nothing, which fails this comparison, so the function falls
        ' through to its default False.
        If Registro = clave Then
            Return True
        End If

    End Function

    Public Function FinishedTri() As Boolean
        On Error Resume Next

        Dim Registro1 As String
        Registro1 = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\" & CKey, "Sec", Nothing)

        ' Any non-empty Sec value returns True. A missing value reads as Nothing, which VB treats
        ' as equal to an empty string, so the result is False.
        If Registro1 = "End" Or Registro1 <> "" Then
            Return True
        End If
    End Function

    Public Function ExpireTimeTri() As Boolean
        Dim date2, dateNow, Registro As String

        Dim t2, t1 As Date
        Dim Days As Integer
        Registro = Nothing

        Dim today As Date = Date.Today
        Dim obj_class As Object = Nothing
        On Error Resume Next

        Registro = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\" & CKey, "T", Nothing)
        t1 = CDate(Registro)
        t1 = CType(Registro, Date)
        dateNow = Now.Date

        t2 = CDate(dateNow)
        t2 = CType(dateNow, Date)

        ' Whole-day difference between today and the stored T date. A date stored 10 days ago
        ' gives 10 and False, 15 days or more gives True, and a future date gives a negative count
        ' and True. A missing or unreadable T leaves t1 at its default date, which makes Days very
        ' large.
        Days = t2.ToOADate - t1.ToOADate

        If Days >= 15 Or Days < 0 Then
            Return True
        Else

        End If

    End Function

    Public Function SetMgWin7WinV1() As String
        On Error Resume Next

        Dim today As Date = Date.Today
        Dim Registro As String
        Registro = Nothing

        Registro = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\" & CKey, "T", Nothing)
        ' An absent T value selects the message about keys that could not be created; otherwise
        ' the trial-expired message is returned.
        If Registro = "" Then
            Return "It seems your system does not allow to create the needed keys to complete the installation " & vbNewLine _
            & "If this trouble persists, please, communicate to: support@evvazo.example"
        End If

        Return "The 15 day trial period has expired." & vbNewLine & "In order to gain access to this product " & "please go to the Start menu / Programs/ Evvazo /Conditional Formatting for Excel/Register"

    End Function


    Public Function ExitsKey(ByVal ParentKey As Microsoft.Win32.RegistryKey, ByVal SubKey As String) As Boolean
        On Error Resume Next
        ' Any error, including denied write access, resumes past this line with key still Nothing,
        ' so the result stays False.
        Dim key As Microsoft.Win32.RegistryKey = ParentKey.OpenSubKey(SubKey, True)
        If key IsNot Nothing Then
            key.Close()
            Return True
        End If
    End Function


    Public Function prcCheckedRefundMyMoney_WhatTheHelp1() As String
        On Error Resume Next

        Dim bkeyx = ExitsKey(Registry.ClassesRoot, REGKEY_REFUND_1)

        Dim bkeyx2 = ExitsKey(Registry.ClassesRoot, REGKEY_REFUND_2)

        ' Returns the fixed refund string if either subkey exists; otherwise the function ends
        ' with its default Nothing.
        If bkeyx Or bkeyx2 Then

            Return REFUND_VALUE_RETURN

        End If


    End Function


    Public Sub prcLink1(ByVal Theurl As String)
        ' This call has no error handling, so failures from Process.Start reach the caller.
        System.Diagnostics.Process.Start(Theurl)
    End Sub
End Class
