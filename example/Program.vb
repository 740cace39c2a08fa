' Calls EC64 as the Excel add-in does: Example.exe [workbook newplace [link]]
Module Program
    ''' <summary>
    ''' Main prints every helper result first and touches files only when arguments are given. With
    ''' two or more arguments, the workbook is moved to the new place and the file there is then
    ''' deleted, so nothing is left at either path afterwards.
    ''' </summary>
    Sub Main(args As String())
        Dim helper As New EC64.SystemHelper
        Console.WriteLine("Hola: " & helper.Hola("Hola"))
        Console.WriteLine("IslicensedVersion: " & helper.IslicensedVersion())
        Console.WriteLine("Enabledx: " & helper.Enabledx())
        Console.WriteLine("SetMgWin7WinV: " & helper.SetMgWin7WinV())
        Console.WriteLine("prcCheckedRefundMyMoney_WhatTheHelp: " & helper.prcCheckedRefundMyMoney_WhatTheHelp())
        Console.WriteLine("Screen: " & helper.ScreenWidth() & "x" & helper.ScreenHeight())
        Console.WriteLine("DefaultPrinterInfo: " & helper.DefaultPrinterInfo())
        Console.WriteLine("Get_Printers_local: " & helper.Get_Printers_local())
        If args.Length >= 2 Then
            helper.MoveBook(args(0), args(1))
            ' A True here means only that a file exists at the destination after the move, not
            ' that this file was the one moved from args(0).
            Console.WriteLine("MoveBook: " & IO.File.Exists(args(1)))
            helper.ShellDelete(args(1))
            Console.WriteLine("ShellDelete: " & Not IO.File.Exists(args(1)))
        End If
        If args.Length >= 3 Then
            ' The printed text is the argument itself; whether the link actually opened is not
            ' checked.
            helper.prcLink(args(2))
            Console.WriteLine("prcLink: " & args(2))
        End If
    End Sub
End Module
