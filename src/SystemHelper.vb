' Provides add-in helpers for licensing calls, file moves and deletes, screen size and printer
' names. Each licensing method creates a fresh CReg so that its constructor sets the key name and
' expected value before the call is forwarded. No state is kept between calls.
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Security.AccessControl
Imports System.Security.Principal

Public Class SystemHelper
    Public Function Hola(ByVal h As String) As String
        ' The Integer 1 is concatenated as text, so "x" returns "x1".
        Return h & 1
    End Function

    Public Function Enabledx() As Boolean
        Dim lMet As New CReg
        Return lMet.Enabledx1()
    End Function

    Public Function SetMgWin7WinV() As String
        Dim lMet As New CReg
        Return lMet.SetMgWin7WinV1()
    End Function

    Public Function prcCheckedRefundMyMoney_WhatTheHelp() As String
        Dim lMet As New CReg
        Return lMet.prcCheckedRefundMyMoney_WhatTheHelp1()
    End Function

    Public Function IslicensedVersion() As Boolean
        Dim lMet As New CReg
        Return lMet.IslicensedVersion1()
    End Function

    Public Sub prcLink(ByVal TheUrl As String)
        Dim lMet As New CReg
        lMet.prcLink1(TheUrl)
    End Sub

    Public Sub ShellDelete(ByVal Thepath As String)
        ' Any error from the delete is swallowed, so callers cannot tell whether it succeeded.
        On Error Resume Next
        System.IO.File.Delete(Thepath)
    End Sub

    Public Sub SDeletebyPath(ByVal Thepath As String)
        On Error Resume Next
        System.IO.File.Delete(Thepath)
    End Sub

    Public Function ScreenHeight()
        Return My.Computer.Screen.Bounds.Height
    End Function

    Public Function ScreenWidth()
        Return My.Computer.Screen.Bounds.Width
    End Function


    Public Sub MoveBook(ByVal FileToMove As String, ByVal MoveLocation As String)
        ' Any error from the move is swallowed, so a failed move is silent.
        On Error Resume Next
        System.IO.File.Move(FileToMove, MoveLocation)
    End Sub

    Public Function DefaultPrinterInfo() As String
        ' A new PrinterSettings starts on the system default printer, so this returns the default
        ' printer's name.
        Dim settings As New Printing.PrinterSettings()
        Return settings.PrinterName
    End Function

    Public Function Get_Printers_local() As String
        Dim printers As String = Nothing
        For Each printername As String In _
            Printing.PrinterSettings.InstalledPrinters

            ' Each name is prepended with a trailing comma, so printers A then B build "B,A,",
            ' which reverses the enumeration order.
            printers = printername & "," & printers
        Next
        ' With no printers the string stays Nothing, whose Len is 0, so an empty string is
        ' returned.
        If Len(printers) = 0 Then
            Return ""
        End If
        ' Drops the final trailing comma, so "B,A," becomes "B,A".
        Return Mid(printers, 1, Len(printers) - 1)
    End Function

End Class
