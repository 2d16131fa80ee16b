' Stand-in for the VistaDB embedded database engine (written from the program's calls):
' the direct-access (DDA) objects the program uses to load seed data from XML.
Imports System.Xml
Imports VistaDB.Diagnostic
Imports VistaDB.Sql

Namespace VistaDB.DDA

    Public Enum VistaDBXmlReadMode
        ReadNormal
        StrictValidate
    End Enum

    Public Interface IVistaDBDDA
        Function OpenDatabase(ByVal fileName As String, ByVal mode As VistaDBDatabaseOpenMode, ByVal password As String) As IVistaDBDatabase
    End Interface

    Public Interface IVistaDBDatabase
        Inherits IDisposable
        Sub AddToXmlTransferList(ByVal tableName As String)
        Function ImportXml(ByVal reader As XmlReader, ByVal mode As VistaDBXmlReadMode, ByVal flag As Boolean) As Long
        Sub Close()
    End Interface

    Public NotInheritable Class VistaDBEngine
        Private Shared ReadOnly mConnections As New VistaDBEngineConnections

        Public Shared ReadOnly Property Connections As VistaDBEngineConnections
            Get
                Return mConnections
            End Get
        End Property
    End Class

    Public Class VistaDBEngineConnections
        Public Function OpenDDA() As IVistaDBDDA
            Return New DdaEngine
        End Function
    End Class

    Friend Class DdaEngine
        Implements IVistaDBDDA

        ''' <summary>
        ''' The open mode and password are ignored and the file is always opened the same way,
        ''' whereas VistaDB applies the requested sharing mode and uses the password to open an
        ''' encrypted database.
        ''' </summary>
        Public Function OpenDatabase(ByVal fileName As String, ByVal mode As VistaDBDatabaseOpenMode, ByVal password As String) As IVistaDBDatabase Implements IVistaDBDDA.OpenDatabase
            Return New DdaDatabase(VistaDBException.Wrap(Function() New SqlEngineDatabase(fileName, True)))
        End Function
    End Class

    Friend Class DdaDatabase
        Implements IVistaDBDatabase
        Private ReadOnly mDb As SqlEngineDatabase
        Private ReadOnly mTables As New List(Of String)

        Public Sub New(ByVal db As SqlEngineDatabase)
            mDb = db
        End Sub

        Public Sub AddToXmlTransferList(ByVal tableName As String) Implements IVistaDBDatabase.AddToXmlTransferList
            mTables.Add(tableName)
        End Sub

        ''' <summary>
        ''' DataSet-style XML: each child of the root whose name is a table on the transfer list is one
        ''' row, its child elements are the columns (text coerced to the declared type); columns not
        ''' given take their default. Returns the number of rows imported.
        ''' </summary>
        Public Function ImportXml(ByVal reader As XmlReader, ByVal mode As VistaDBXmlReadMode, ByVal flag As Boolean) As Long Implements IVistaDBDatabase.ImportXml
            Dim doc As New XmlDocument
            doc.Load(reader)
            Dim columns As New Dictionary(Of String, List(Of SqlResultColumn))(StringComparer.OrdinalIgnoreCase)
            Dim n As Long = 0
            Return VistaDBException.Wrap(
                Function()
                    mDb.BeginTransaction()
                    Try
                        For Each row As XmlElement In doc.DocumentElement.ChildNodes.OfType(Of XmlElement)()
                            Dim strTable As String = mTables.FirstOrDefault(Function(t) t.Equals(XmlConvert.DecodeName(row.LocalName), StringComparison.OrdinalIgnoreCase))
                            If strTable Is Nothing Then Continue For
                            If Not columns.ContainsKey(strTable) Then columns(strTable) = mDb.TableColumns(strTable)
                            If columns(strTable) Is Nothing Then Throw New SqlEngineException("Invalid object name '" & strTable & "'.", 208)
                            Dim names As New List(Of String), values As New List(Of Object)
                            For Each col As XmlElement In row.ChildNodes.OfType(Of XmlElement)()
                                Dim strCol As String = XmlConvert.DecodeName(col.LocalName)
                                If columns(strTable).Any(Function(c) c.Name.Equals(strCol, StringComparison.OrdinalIgnoreCase)) AndAlso Not names.Contains(strCol, StringComparer.OrdinalIgnoreCase) Then
                                    names.Add(strCol)
                                    values.Add(col.InnerText)
                                End If
                            Next
                            If names.Count > 0 Then n += mDb.InsertRows(strTable, names, {values.ToArray()})
                        Next
                        mDb.CommitTransaction()
                    Catch
                        mDb.RollbackTransaction()
                        Throw
                    End Try
                    Return n
                End Function)
        End Function

        Public Sub Close() Implements IVistaDBDatabase.Close
            mDb.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mDb.Close()
        End Sub
    End Class

End Namespace
