' Updates one row of table hTag, found by its TagID, through two shared Update overloads. The
' first writes every column from typed arguments, and the second writes only the columns named by
' the SqlParameters the caller passes. Each call opens its own connection from
' g_strConnectionString, runs a single UPDATE, and closes the connection, so it never joins a
' transaction or connection the caller holds. Any failure other than a thread abort reaches the
' caller as an ApplicationException that keeps the original exception as InnerException.
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient


Partial Friend NotInheritable Class clsDbhTag


#Region "Methods - Update records"

	'Update a record in table "hTag"

	Friend Shared Overloads Sub Update( _
								ByVal guidTagID As Guid, _
								ByVal strTagTagNo As String, _
								ByVal strTagRFiD As String, _
								ByVal strTagARGTReferenceNo As String, _
								ByVal strTagLocationCode As String, _
								ByVal strTagTestModel As String, _
								ByVal strTagPaddockNo As String, _
								ByVal intTagSeason As Int32?, _
								ByVal strTagLotNo As String, _
								ByVal strTagLevel As String, _
								ByVal intTagSubAreaNo As Int32?, _
								ByVal intTagGroupNo As Int32?, _
								ByVal intTagBaleNo As Int32?, _
								ByVal intTagNoofBales As Int32?, _
								ByVal intTagNoofCores As Int32?, _
								ByVal dblTagTotalCoreWgt As Double?, _
								ByVal intTagNoofBaleTags As Int32?, _
								ByVal intTagNoofTestLabels As Int32?, _
								ByVal strTagCancelled As String, _
								ByVal strTagTestResult As String, _
								ByVal strTagTestLinesGenerated As String, _
								ByVal strTagDescription As String, _
								ByVal strTagInspector As String, _
								ByVal strTagScheduledInspectionDate As String, _
								ByVal intTagGrowerNo As Int32?, _
								ByVal strTagGrowerName As String, _
								ByVal strTagPaddockName As String, _
								ByVal intTagPrintSequence As Int32?, _
								ByVal strTagPrintSet As String, _
								ByVal strTagReceipted As String, _
								ByVal dtTagDateCreated As Date?, _
								ByVal dtTagTimeCreated As Date?, _
								ByVal strTagUserCreated As String, _
								ByVal strTagGPSMappingRequired As String, _
								ByVal strTagGPSMappingCompleted As String, _
								ByVal dtTagImportedDate As Date?, _
								ByVal blnTagSentToNav As Boolean? _
								)
		' Fixed statement that sets every column except the key, so a caller must pass the current
		' value of any field it means to keep. Passing Nothing for a field sets that column to
		' NULL.
		Const cstrCommand = "UPDATE " & _
							"[hTag]" & _
							" SET " & _
							"[TagTagNo] = @TagTagNo, " & _
							"[TagRFiD] = @TagRFiD, " & _
							"[TagARGTReferenceNo] = @TagARGTReferenceNo, " & _
							"[TagLocationCode] = @TagLocationCode, " & _
							"[TagTestModel] = @TagTestModel, " & _
							"[TagPaddockNo] = @TagPaddockNo, " & _
							"[TagSeason] = @TagSeason, " & _
							"[TagLotNo] = @TagLotNo, " & _
							"[TagLevel] = @TagLevel, " & _
							"[TagSubAreaNo] = @TagSubAreaNo, " & _
							"[TagGroupNo] = @TagGroupNo, " & _
							"[TagBaleNo] = @TagBaleNo, " & _
							"[TagNoofBales] = @TagNoofBales, " & _
							"[TagNoofCores] = @TagNoofCores, " & _
							"[TagTotalCoreWgt] = @TagTotalCoreWgt, " & _
							"[TagNoofBaleTags] = @TagNoofBaleTags, " & _
							"[TagNoofTestLabels] = @TagNoofTestLabels, " & _
							"[TagCancelled] = @TagCancelled, " & _
							"[TagTestResult] = @TagTestResult, " & _
							"[TagTestLinesGenerated] = @TagTestLinesGenerated, " & _
							"[TagDescription] = @TagDescription, " & _
							"[TagInspector] = @TagInspector, " & _
							"[TagScheduledInspectionDate] = @TagScheduledInspectionDate, " & _
							"[TagGrowerNo] = @TagGrowerNo, " & _
							"[TagGrowerName] = @TagGrowerName, " & _
							"[TagPaddockName] = @TagPaddockName, " & _
							"[TagPrintSequence] = @TagPrintSequence, " & _
							"[TagPrintSet] = @TagPrintSet, " & _
							"[TagReceipted] = @TagReceipted, " & _
							"[TagDateCreated] = @TagDateCreated, " & _
							"[TagTimeCreated] = @TagTimeCreated, " & _
							"[TagUserCreated] = @TagUserCreated, " & _
							"[TagGPSMappingRequired] = @TagGPSMappingRequired, " & _
							"[TagGPSMappingCompleted] = @TagGPSMappingCompleted, " & _
							"[TagImportedDate] = @TagImportedDate, " & _
							"[TagSentToNav] = @TagSentToNav" & _
							" WHERE [TagID] = @TagID"

		' Every exception raised while connecting, building parameters or executing is converted
		' by the Catch clauses below.
		Try
			' A new connection per call means consecutive updates run independently, and a later
			' failure does not undo an earlier success.
			Using dbcConn As New SqlConnection(g_strConnectionString)
				dbcConn.Open()
				' The parameters are added by name, so their order here does not need to match the
				' order of the placeholders in cstrCommand.
				Using dbcCmd As New SqlClient.SqlCommand(cstrCommand, dbcConn)
					' The key is typed as UniqueIdentifier, so the WHERE clause compares GUIDs
					' directly and never does a string conversion.
					dbcCmd.Parameters.Add("@TagID", SqlDbType.UniqueIdentifier).Value = guidTagID
					' A parameter whose Value is Nothing is treated by SqlClient as not supplied,
					' and the statement would fail. DBNull.Value is what sends SQL NULL. An empty
					' string is not Nothing, so "" is stored as an empty string rather than NULL.
					If strTagTagNo Is Nothing Then
						dbcCmd.Parameters.Add("@TagTagNo", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagTagNo", SqlDbType.VarChar).Value = strTagTagNo
					End If
					If strTagRFiD Is Nothing Then
						dbcCmd.Parameters.Add("@TagRFiD", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagRFiD", SqlDbType.VarChar).Value = strTagRFiD
					End If
					If strTagARGTReferenceNo Is Nothing Then
						dbcCmd.Parameters.Add("@TagARGTReferenceNo", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagARGTReferenceNo", SqlDbType.VarChar).Value = strTagARGTReferenceNo
					End If
					If strTagLocationCode Is Nothing Then
						dbcCmd.Parameters.Add("@TagLocationCode", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagLocationCode", SqlDbType.VarChar).Value = strTagLocationCode
					End If
					If strTagTestModel Is Nothing Then
						dbcCmd.Parameters.Add("@TagTestModel", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagTestModel", SqlDbType.VarChar).Value = strTagTestModel
					End If
					If strTagPaddockNo Is Nothing Then
						dbcCmd.Parameters.Add("@TagPaddockNo", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagPaddockNo", SqlDbType.VarChar).Value = strTagPaddockNo
					End If
					' Nullable integers follow the same rule. HasValue False becomes NULL, and a
					' value such as 2023 is boxed as a plain Int32 for the Int parameter.
					If intTagSeason Is Nothing Then
						dbcCmd.Parameters.Add("@TagSeason", SqlDbType.Int).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagSeason", SqlDbType.Int).Value = intTagSeason
					End If
					If strTagLotNo Is Nothing Then
						dbcCmd.Parameters.Add("@TagLotNo", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagLotNo", SqlDbType.VarChar).Value = strTagLotNo
					End If
					If strTagLevel Is Nothing Then
						dbcCmd.Parameters.Add("@TagLevel", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagLevel", SqlDbType.VarChar).Value = strTagLevel
					End If
					If intTagSubAreaNo Is Nothing Then
						dbcCmd.Parameters.Add("@TagSubAreaNo", SqlDbType.Int).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagSubAreaNo", SqlDbType.Int).Value = intTagSubAreaNo
					End If
					If intTagGroupNo Is Nothing Then
						dbcCmd.Parameters.Add("@TagGroupNo", SqlDbType.Int).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagGroupNo", SqlDbType.Int).Value = intTagGroupNo
					End If
					If intTagBaleNo Is Nothing Then
						dbcCmd.Parameters.Add("@TagBaleNo", SqlDbType.Int).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagBaleNo", SqlDbType.Int).Value = intTagBaleNo
					End If
					If intTagNoofBales Is Nothing Then
						dbcCmd.Parameters.Add("@TagNoofBales", SqlDbType.Int).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagNoofBales", SqlDbType.Int).Value = intTagNoofBales
					End If
					If intTagNoofCores Is Nothing Then
						dbcCmd.Parameters.Add("@TagNoofCores", SqlDbType.Int).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagNoofCores", SqlDbType.Int).Value = intTagNoofCores
					End If
					' The Float parameter carries the full Double value. Nothing becomes NULL
					' instead of 0.
					If dblTagTotalCoreWgt Is Nothing Then
						dbcCmd.Parameters.Add("@TagTotalCoreWgt", SqlDbType.Float).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagTotalCoreWgt", SqlDbType.Float).Value = dblTagTotalCoreWgt
					End If
					If intTagNoofBaleTags Is Nothing Then
						dbcCmd.Parameters.Add("@TagNoofBaleTags", SqlDbType.Int).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagNoofBaleTags", SqlDbType.Int).Value = intTagNoofBaleTags
					End If
					If intTagNoofTestLabels Is Nothing Then
						dbcCmd.Parameters.Add("@TagNoofTestLabels", SqlDbType.Int).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagNoofTestLabels", SqlDbType.Int).Value = intTagNoofTestLabels
					End If
					If strTagCancelled Is Nothing Then
						dbcCmd.Parameters.Add("@TagCancelled", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagCancelled", SqlDbType.VarChar).Value = strTagCancelled
					End If
					If strTagTestResult Is Nothing Then
						dbcCmd.Parameters.Add("@TagTestResult", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagTestResult", SqlDbType.VarChar).Value = strTagTestResult
					End If
					If strTagTestLinesGenerated Is Nothing Then
						dbcCmd.Parameters.Add("@TagTestLinesGenerated", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagTestLinesGenerated", SqlDbType.VarChar).Value = strTagTestLinesGenerated
					End If
					If strTagDescription Is Nothing Then
						dbcCmd.Parameters.Add("@TagDescription", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagDescription", SqlDbType.VarChar).Value = strTagDescription
					End If
					If strTagInspector Is Nothing Then
						dbcCmd.Parameters.Add("@TagInspector", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagInspector", SqlDbType.VarChar).Value = strTagInspector
					End If
					If strTagScheduledInspectionDate Is Nothing Then
						dbcCmd.Parameters.Add("@TagScheduledInspectionDate", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagScheduledInspectionDate", SqlDbType.VarChar).Value = strTagScheduledInspectionDate
					End If
					If intTagGrowerNo Is Nothing Then
						dbcCmd.Parameters.Add("@TagGrowerNo", SqlDbType.Int).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagGrowerNo", SqlDbType.Int).Value = intTagGrowerNo
					End If
					If strTagGrowerName Is Nothing Then
						dbcCmd.Parameters.Add("@TagGrowerName", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagGrowerName", SqlDbType.VarChar).Value = strTagGrowerName
					End If
					If strTagPaddockName Is Nothing Then
						dbcCmd.Parameters.Add("@TagPaddockName", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagPaddockName", SqlDbType.VarChar).Value = strTagPaddockName
					End If
					If intTagPrintSequence Is Nothing Then
						dbcCmd.Parameters.Add("@TagPrintSequence", SqlDbType.Int).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagPrintSequence", SqlDbType.Int).Value = intTagPrintSequence
					End If
					If strTagPrintSet Is Nothing Then
						dbcCmd.Parameters.Add("@TagPrintSet", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagPrintSet", SqlDbType.VarChar).Value = strTagPrintSet
					End If
					If strTagReceipted Is Nothing Then
						dbcCmd.Parameters.Add("@TagReceipted", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagReceipted", SqlDbType.VarChar).Value = strTagReceipted
					End If
					' A DateTime parameter rejects dates before 1 January 1753, so a value such as
					' Date.MinValue fails on execution and surfaces as the wrapped
					' ApplicationException.
					If dtTagDateCreated Is Nothing Then
						dbcCmd.Parameters.Add("@TagDateCreated", SqlDbType.DateTime).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagDateCreated", SqlDbType.DateTime).Value = dtTagDateCreated
					End If
					' The full Date value is sent, including its date part, even though this
					' column appears to hold the creation time.
					If dtTagTimeCreated Is Nothing Then
						dbcCmd.Parameters.Add("@TagTimeCreated", SqlDbType.DateTime).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagTimeCreated", SqlDbType.DateTime).Value = dtTagTimeCreated
					End If
					If strTagUserCreated Is Nothing Then
						dbcCmd.Parameters.Add("@TagUserCreated", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagUserCreated", SqlDbType.VarChar).Value = strTagUserCreated
					End If
					If strTagGPSMappingRequired Is Nothing Then
						dbcCmd.Parameters.Add("@TagGPSMappingRequired", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagGPSMappingRequired", SqlDbType.VarChar).Value = strTagGPSMappingRequired
					End If
					If strTagGPSMappingCompleted Is Nothing Then
						dbcCmd.Parameters.Add("@TagGPSMappingCompleted", SqlDbType.VarChar).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagGPSMappingCompleted", SqlDbType.VarChar).Value = strTagGPSMappingCompleted
					End If
					If dtTagImportedDate Is Nothing Then
						dbcCmd.Parameters.Add("@TagImportedDate", SqlDbType.DateTime).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagImportedDate", SqlDbType.DateTime).Value = dtTagImportedDate
					End If
					' Bit maps True to 1 and False to 0. Nothing becomes NULL rather than False.
					If blnTagSentToNav Is Nothing Then
						dbcCmd.Parameters.Add("@TagSentToNav", SqlDbType.Bit).Value = DBNull.Value
					Else
						dbcCmd.Parameters.Add("@TagSentToNav", SqlDbType.Bit).Value = blnTagSentToNav
					End If
					' The affected-row count is discarded. If no row has this TagID, nothing
					' changes and no error is raised.
					dbcCmd.ExecuteNonQuery()
				End Using
				' This line is reached only on success. When an exception occurs, disposal by the
				' Using block closes the connection instead.
				dbcConn.Close()
			End Using
		Catch oThreadEx As Threading.ThreadAbortException
			' A thread abort is rethrown unchanged so it is not disguised as an
			' ApplicationException.
			Throw
		Catch oEx As Exception
			' The message names the method and table, and oEx is kept as InnerException so callers
			' can still inspect the SqlException or other cause.
			Throw New ApplicationException("clsDbhTag.Update: Error updating record in table ""hTag"": " + oEx.Message, oEx)
		End Try

	End Sub

	'update a record in table "hTag" with the passed parameters, which are ADO.NET parameters, each containing a parameter name starting with "@" and specifying the name of a field in the table

	Friend Overloads Shared Sub Update(ByVal guidTagID As Guid, ParamArray aspParams() As SqlClient.SqlParameter)
		' Built at run time because the SET clause depends on which parameters the caller
		' supplies.
		Dim strCommand As String
		' Holds one assignment per supplied parameter, in the order the caller passed them.
		Dim colCommandFieldsList As New List(Of String)

		' Validation errors thrown inside this block are also wrapped by the Catch below. A
		' missing "@" therefore reaches the caller as an ApplicationException whose inner
		' exception carries the offending name.
		Try
			'Build list of command fields
			For Each aspParam As SqlParameter In aspParams
				' The parameter name doubles as the column name, so the "@" prefix is required
				' both to strip it into a column name and to match the placeholder.
				If Not aspParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
				End If
				' For example, a parameter named "@TagLotNo" yields "[TagLotNo] = @TagLotNo". The
				' column name is the parameter name with its leading "@" characters removed.
				colCommandFieldsList.Add("[" & aspParam.ParameterName.TrimStart("@"c) & "] = " & aspParam.ParameterName)
			Next
			'build command
			strCommand = "UPDATE [hTag] SET " & String.Join(", ", colCommandFieldsList.ToArray()) & " WHERE [TagID] = @TagID"

			' As in the first overload, each call uses its own connection and runs independently
			' of any caller transaction.
			Using dbcConn As New SqlConnection(g_strConnectionString)
				dbcConn.Open()
				Using dbcCmd As New SqlClient.SqlCommand(strCommand, dbcConn)
					' The key parameter is added first and separately from the caller's
					' parameters, which are only ever used in the SET clause.
					dbcCmd.Parameters.Add("@TagID", SqlDbType.UniqueIdentifier).Value = guidTagID
					' The caller's SqlParameter objects are attached as they are, so their own
					' SqlDbType, size and Value decide how each column is written. Because the
					' same objects are attached, a Value of Nothing is treated as not supplied,
					' and DBNull.Value is needed for NULL. If aspParams is empty, the statement
					' has nothing after SET and fails on execution.
					dbcCmd.Parameters.AddRange(aspParams)
					' As in the first overload, a TagID that matches no row leaves the table
					' unchanged without raising an error.
					dbcCmd.ExecuteNonQuery()
				End Using
				dbcConn.Close()
			End Using
		Catch oThreadEx As Threading.ThreadAbortException
			' Thread aborts propagate unchanged here as well.
			Throw
		Catch oEx As Exception
			' The same message prefix as the first overload, so callers cannot tell from the text
			' which overload failed. The inner exception identifies the actual cause.
			Throw New ApplicationException("clsDbhTag.Update: Error updating record in table ""hTag"": " + oEx.Message, oEx)
		End Try

	End Sub

#End Region

End Class
