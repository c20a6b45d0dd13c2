' Wraps zipping and unzipping so callers get True or False instead of an exception; zipping uses
' DotNetZip directly, while unzipping is handed to clsPMSCloud.
Imports pmsCloud.pmsCloud
Imports Ionic.Zip
Imports System

Imports System.Xml.XPath

Namespace pmsCommonNet4
Public Class clsZip
    Public Function ZipFile(ByVal asSoruceFile As String, ByVal asZipFileName As String) As Boolean

        Try


            Using zip As Ionic.Zip.ZipFile = New Ionic.Zip.ZipFile()

            ' The second argument reduces to an empty directory path, so the source file is stored
            ' at the archive's top level without its folders.
            zip.AddFile(asSoruceFile, "..\...\".ToString.Replace("..\...\", Nothing))

            zip.Save(asZipFileName)
            End Using
            Return True
        Catch ex As Exception
            ' Any failure, such as a missing source or an unwritable target, becomes False and the
            ' exception detail is discarded.
            Return False
        End Try

    End Function

    Public Function UnZipFile(ByVal asFileToUnzip As String, ByVal asLocationWhereFileWillBeExtracted As String) As Boolean
        Try

            Dim lpmsCloud As New clsPMSCloud
            lpmsCloud.asExtractFile(asFileToUnzip, asLocationWhereFileWillBeExtracted)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
End Namespace
