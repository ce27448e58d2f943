' Keeps a list of connected objects and turns it into XML and back. By default the XML is
' encrypted and stored in the Content of an outer CustomData, which is serialized again.
' LoadFromString undoes that wrapping, then relinks columns to their tables and resolves filter
' class names into types. Cleanup only acts after ConnectWorkbook has stored a workbook, and
' SaveToString always runs Cleanup first.
Imports DevExpress.Spreadsheet
Imports Wellalor.RevitAddin.Tables.Utils
Imports Wellalor.RevitAddin.Tables.Exceptions

Namespace Wellalor.RevitAddin.Tables.Data

    Public Class CustomData

        Public Property Content As String

        Public Property Version As String

        Public Property ConnectedObjects As New List(Of ConnectedObject)

		''' <summary>
		''' With encryption on, content is the outer wrapper: its Content is decrypted to get the
		''' real XML, which is then deserialized the same way as the unencrypted case.
		''' </summary>
		Public Shared Function LoadFromString(content As String, Optional noEncryption As Boolean = False) As CustomData
			If Not noEncryption Then
				Dim temp = XMLSerializationHelper.DeserializeFromString(Of CustomData)(content)
				content = EncryptionHelper.DecryptText(temp.Content, "<encryption-key>")
			End If

			Dim tmp = XMLSerializationHelper.DeserializeFromString(Of CustomData)(content)
			For Each obj As ConnectedObject In tmp.ConnectedObjects
				If TypeOf obj Is Table Then
					Dim tbl = CType(obj, Table)

					' Update reference to table for each column
					For Each col As TableColumn In tbl.Columns
						col.Table = tbl

						' Update Host reference in bound attributes
						col.BoundAttribute.Host = col
					Next

					If (TypeOf tbl.Datasource Is ElementCollection) Then
						Dim collection As ElementCollection = CType(tbl.Datasource, ElementCollection)
						' Names are resolved only when there are more names than types. For
						' example, 2 names and 0 types adds both types, and the Contains check
						' skips names already present.
						If (Not collection.FilterData Is Nothing) AndAlso (collection.FilterData.ClassNames.Count > collection.FilterData.Classes.Count) Then
							For Each cls As String In collection.FilterData.ClassNames
								Try
									' With throwOnError set to True, an unknown name throws, and
									' the catch reports it as InvalidDataException.
									Dim classType As System.Type = System.Type.GetType(cls, True)
									If Not collection.FilterData.Classes.Contains(classType) Then
										collection.FilterData.Classes.Add(classType)
									End If
								Catch ex As Exception
									Throw New InvalidDataException(
										String.Format(
											SR.ExFmtDtaTypeDoesnotexist_s, cls))
								End Try
							Next
						End If
					End If
				End If
			Next

			Return tmp
		End Function

        Public Function SaveToString(Optional noEncryption As Boolean = False) As String
			' Pruning happens before the Version stamp and serialization, so removed objects are
			' never written.
			Cleanup()
			If Not noEncryption Then
				Version = My.Application.Info.Version.ToString()
				Dim result = XMLSerializationHelper.SerializeToString(Of CustomData)(Me)
                ' The wrapper carries only the encrypted text; its Version and ConnectedObjects
                ' stay at their defaults.
                Dim x As New CustomData
                x.Content = EncryptionHelper.EncryptText(result, "<encryption-key>")
				Return XMLSerializationHelper.SerializeToString(Of CustomData)(x)
			Else
				Return XMLSerializationHelper.SerializeToString(Of CustomData)(Me)
			End If

        End Function

        Public Sub Cleanup()
            If Not _Workbook Is Nothing Then
                ' Removals are collected first and applied after the loop, so ConnectedObjects is
                ' not changed while it is being enumerated.
                Dim removeList = New List(Of ConnectedObject)()
                For Each obj As ConnectedObject In ConnectedObjects
                    Dim tbl As Table = TryCast(obj, Table)

                    If Not tbl Is Nothing Then
                        tbl.Cleanup()

                        If tbl.Columns.Count = 0 Then
                            ' The table has no columns anymore, it must be removed.
                            removeList.Add(tbl)
							' A table with no columns is dropped without checking its defined
							' name.
							Continue For
						End If
                    End If

                    If (Not obj.ValidateDefinedName(_Workbook)) Then
                        removeList.Add(obj)
                    End If
                Next

                ConnectedObjects.RemoveAll(Function(it) removeList.Contains(it))
            End If
        End Sub

        Public Function GetAllObjectsFromSheet(ws As Worksheet) As IEnumerable(Of ConnectedObject)
            ' Matches objects by reference to the given worksheet.
            Return ConnectedObjects.Where(Function(it) it.Worksheet Is ws)
        End Function

        Public Sub ConnectWorkbook(wb As IWorkbook)
            ' The workbook is stored before each object is connected.
            _Workbook = wb
            For Each obj As ConnectedObject In ConnectedObjects
                obj.ConnectWorkbook(wb)
            Next
        End Sub

        Private _Workbook As IWorkbook
        Public ReadOnly Property Workbook As IWorkbook
            Get
                Return _Workbook
            End Get
        End Property

    End Class

End Namespace
