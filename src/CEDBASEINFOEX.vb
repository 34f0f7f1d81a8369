' Managed field layout for the database description passed to CeCreateDatabaseEx2.
Imports System.Runtime.InteropServices

Public Class CEDBASEINFOEX
    Public wVersion As Short ' unsigned 
    Public dwFlags As Integer
    Public dwDbaseType As Integer
    Public dwNumRecords As Integer
    Public wNumSortOrder As Short
    Public dwSize As Integer
    Public ftLastModified As FILETIME
End Class
