Imports System.Drawing.Printing
Imports System.ComponentModel

#Region "Class PrintingUtilities"
''' -----------------------------------------------------------------------------
''' Project	 : MathResourceStudio5
''' Class	 : Classes.PrintingUtilities
'''
''' <summary>
''' A suite of printing utilities.
''' </summary>
''' -----------------------------------------------------------------------------
Friend Module PrintUtilities

#Region " Public Functions "

#Region " Show PrintPage "
''' -----------------------------------------------------------------------------
''' <summary>
''' Checks to see if a printer is installed.
''' </summary>
''' <returns>A boolean value.</returns>
''' -----------------------------------------------------------------------------
Public Function PrinterInstalled() As Boolean
    ' A Win32Exception from querying printers counts as no printer. A count of zero also falls
    ' through and returns False.
    Try
        If PrinterSettings.InstalledPrinters.Count > 0 Then
            Return True
        End If
    Catch ex As Win32Exception
        Return False
    End Try
End Function
#End Region

#Region " IsValidPrinter "
''' -----------------------------------------------------------------------------
''' <summary>
''' Determines if the name of a printer is currently installed on the system.
''' </summary>
''' <param name="printerName"></param>
''' <returns>A boolean value.</returns>
''' -----------------------------------------------------------------------------
Public Function IsValidPrinter(ByVal printerName As String) As Boolean
    ' printerName must not be Nothing because Trim is called on it. Trimming stops leading or
    ' trailing spaces from making an installed name fail to match.
    If Not PrinterInstalled() Then Return False

    ' Using disposes the temporary PrintDocument on every path, including both Returns.
    Using temppd As New PrintDocument()
        Try
            temppd.PrinterSettings.PrinterName = printerName.Trim()
            Return temppd.PrinterSettings.IsValid()
        Catch ex As InvalidPrinterException
            Return False
        End Try
    End Using
End Function
#End Region


#End Region

End Module
#End Region
