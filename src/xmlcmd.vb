' Keeps one XML phone book per user at the "xmlPath" setting plus the user id plus ".xml", joined
' with no separator, so the setting must end with one. CreateFile makes an empty "phonebook" file.
' LoadData reads it into a DataSet shaped by an XSD, whose table order the other methods rely on:
' table 0 holds groups, table 1 contacts, table 2 messages. Every change reloads the whole file,
' edits the DataSet and rewrites the file in full.
Imports System
Imports System.Data
Imports System.Configuration
Imports System.Xml
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class xmlCmd

    Public Shared Sub CreateFile(ByVal UserID As String)
        Dim lstrPath As String = System.configuration.ConfigurationManager.AppSettings("xmlPath")
        Dim xmlDoc As XmlDocument
        Dim xmlDec As XmlDeclaration
        Dim xmlElem As XmlElement
        Dim lstrFile As String = lstrPath + UserID + ".xml"
        Dim di As New IO.DirectoryInfo(lstrPath)
        If Not di.Exists Then di.Create()
        Dim fi As New IO.FileInfo(lstrFile)
        ' An existing phone book is left untouched, so calling this again never wipes a user's
        ' data.
        If fi.Exists Then Exit Sub
        xmlDoc = New XmlDocument()
        xmlDec = xmlDoc.CreateXmlDeclaration("1.0", Nothing, "yes")
        ' With no document element yet, the declaration is placed at the start of the empty
        ' document.
        xmlDoc.InsertBefore(xmlDec, xmlDoc.DocumentElement)
        xmlElem = xmlDoc.CreateElement("phonebook")
        xmlDoc.InsertAfter(xmlElem, xmlDec)
        xmlDoc.Save(lstrFile)
    End Sub

    Public Shared Sub SaveMsg (ByVal UserID As String, Byval Msg As String, ByVal xsdPath As String)
        Try
            Dim flDS as Dataset = LoadData(UserID, xsdPath)
            Dim objRow As DataRow
            ' Messages are appended as new rows at the end of table 2; other columns keep their
            ' schema defaults.
            objRow = flDS.tables(2).NewRow()
            objRow("message") = Msg
            flDS.tables(2).Rows.Add(objRow)
            dim lstrPath as string =System.configuration.ConfigurationManager.AppSettings("xmlPath")
            Dim Fname as string = lstrPath + UserId + ".xml"
            flDs.WriteXml(Fname)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Shared Sub DeleteMsg (ByVal UserID As String, Byval row As Integer, ByVal xsdPath As String)
        Try
            Dim flDS as Dataset = LoadData(UserID, xsdPath)
            ' The index is the row's position in table 2 as just loaded. Delete only marks the
            ' row, and WriteXml writes current rows only, so the row is absent from the saved
            ' file.
            flDS.tables(2).Rows(row).Delete
            dim lstrPath as string =System.configuration.ConfigurationManager.AppSettings("xmlPath")
            Dim Fname as string = lstrPath + UserId + ".xml"
            flDs.WriteXml(Fname)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Shared Function LoadData(ByVal UserID As String, ByVal flxsd As String) As DataSet
        Dim fl As XmlDataDocument
        Dim lstrPath As String    =System.configuration.ConfigurationManager.AppSettings("xmlPath")
        Dim Fname as string
        Fname = lstrPath + UserId + ".xml"
        Dim fi As New IO.FileInfo(Fname)
        ' A missing file is first created empty, so a new user loads an empty DataSet instead of
        ' failing.
        If Not fi.Exists Then CreateFile(UserID)
        fl = New XmlDataDocument()
        ' With no resolver, the document does not fetch external resources named in the file.
        fl.XmlResolver = Nothing
        Try
            ' The schema must be read before Load, because the XmlDataDocument maps elements into
            ' tables only through a schema it already has.
            fl.DataSet.ReadXmlSchema(flxsd)
            fl.Load(Fname)
            Return fl.DataSet
        Catch ErrObj As Exception
            LoadData = Nothing
            Throw ErrObj
        End Try
    End Function

    Public Shared Sub WriteData(ByVal UserID As String, ByVal dSet As Dataset)
        Dim lstrPath As String  =System.configuration.ConfigurationManager.AppSettings("xmlPath")
        Dim Fname As String = lstrPath + UserID + ".xml"
        if dSet is nothing then
            ' Passing Nothing deletes the user's phone book file instead of writing it.
            Kill(Fname)
        Else
            dSet.WriteXml(Fname)
        End If
    End Sub

    Public Shared Sub UploadGrFile (Byval flname As String, Byval grname As String, Byval UserId As String, ByVal xsdPath As String)
        CreateFile(UserId)
        Dim fls As Dataset = LoadData(UserId, xsdPath)
        Dim xrd As StreamReader
        Dim xRow As DataRow
        If LEN( grname) > 0 then
           Dim dview1 As New DataView
           With dview1
                .Table = fls.Tables(0)
                ' Single quotes are doubled so that a group name such as "O'Neil" stays a valid
                ' filter literal; the group row is added only if no row with that name exists.
                .RowFilter = "group= '" & grname.Replace("'", "''") & "'"
                .AllowEdit = True
           End With
            If dview1.Count = 0 Then
                xRow = fls.Tables(0).NewRow()
                xRow("group") = grname
                fls.Tables(0).Rows.Add(xRow)
            End If
        End If
        Dim strLine As String
        Dim cell, strName As String
        Dim intComma, i As Integer
        xrd = New StreamReader(flname)
        Try
            Do
                strLine = xrd.ReadLine()
                If strLine Is Nothing Then
                    Exit Do
                Else
                    If IsNumeric(strLine) Then i += 1
                    ' The line is split at its first comma. "0911234567,Ann" gives cell
                    ' "0911234567" and name "Ann", and "5,A,B" gives cell "5" and name "A,B".
                    ' Lines with no comma, or starting with one, are skipped.
                    intComma = strLine.IndexOf(",")
                    If intComma > 0 Then
                        cell = strLine.Substring(0,intComma)
                        strName = strLine.Substring(intComma + 1)
                        xRow = fls.tables(1).NewRow()
                        xRow("name") = strName
                        xRow("cell") = cell
                        ' Each contact takes the group name it was uploaded with, an empty string
                        ' when no group was given.
                        xRow("grn") = grname
                        fls.tables(1).Rows.Add(xRow)
                    End If
                End If
            Loop Until strLine Is Nothing
        Catch ErrorObj as Exception
            Throw ErrorObj
        Finally
            xrd.Close
        End Try
        ' Only a file read to its end is taken into the phone book.
        System.IO.File.Delete (flname)
        WriteData(UserId, fls)
    End Sub

End Class
