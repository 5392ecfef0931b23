' Inserts one row into the hTag table on a connection and transaction that the caller supplies,
' taking every column value as its own argument. The single Insert overload pairs a fixed
' parameterised INSERT statement with one named parameter per column. Each Nothing string or empty
' nullable is bound as database NULL, and the command runs inside the caller's transaction.
' Nothing here opens, commits, rolls back or disposes the connection or transaction, so the caller
' owns their lifetime and decides whether the row persists. Any failure other than a thread abort
' is rethrown as an ApplicationException that names the table and keeps the original error as its
' inner exception.
Partial Friend NotInheritable Class clsDbhTag

#Region " Insert Methods "

	''' <summary>
	''' Precondition: scConnection must already be open and stTransaction must belong to it, because
	''' SqlClient refuses to run a command whose transaction does not match its connection. Many
	''' arguments share a type and are matched by position only, so swapping two String or two
	''' Integer arguments at a call site compiles cleanly and stores values in the wrong columns.
	''' Strings accept Nothing and the other columns use Nullable types, so the caller can leave any
	''' column except TagID as NULL.
	''' </summary>
	Friend Shared Overloads Sub Insert(ByVal scConnection As SqlClient.SqlConnection, _
	 ByVal stTransaction As SqlClient.SqlTransaction, _
	 ByVal guidTagID As System.Guid, _
	 ByVal strTagTagNo As String, _
	 ByVal strTagRFiD As String, _
	 ByVal strTagARGTReferenceNo As String, _
	 ByVal strTagLocationCode As String, _
	 ByVal strTagTestModel As String, _
	 ByVal strTagPaddockNo As String, _
	 ByVal intTagSeason As System.Nullable(Of Integer), _
	 ByVal strTagLotNo As String, _
	 ByVal strTagLevel As String, _
	 ByVal intTagSubAreaNo As System.Nullable(Of Integer), _
	 ByVal intTagGroupNo As System.Nullable(Of Integer), _
	 ByVal intTagBaleNo As System.Nullable(Of Integer), _
	 ByVal intTagNoofBales As System.Nullable(Of Integer), _
	 ByVal intTagNoofCores As System.Nullable(Of Integer), _
	 ByVal dblTagTotalCoreWgt As System.Nullable(Of Double), _
	 ByVal intTagNoofBaleTags As System.Nullable(Of Integer), _
	 ByVal intTagNoofTestLabels As System.Nullable(Of Integer), _
	 ByVal strTagCancelled As String, _
	 ByVal strTagTestResult As String, _
	 ByVal strTagTestLinesGenerated As String, _
	 ByVal strTagDescription As String, _
	 ByVal strTagInspector As String, _
	 ByVal strTagScheduledInspectionDate As String, _
	 ByVal intTagGrowerNo As System.Nullable(Of Integer), _
	 ByVal strTagGrowerName As String, _
	 ByVal strTagPaddockName As String, _
	 ByVal intTagPrintSequence As System.Nullable(Of Integer), _
	 ByVal strTagPrintSet As String, _
	 ByVal strTagReceipted As String, _
	 ByVal dtTagDateCreated As System.Nullable(Of Date), _
	 ByVal dtTagTimeCreated As System.Nullable(Of Date), _
	 ByVal strTagUserCreated As String, _
	 ByVal strTagGPSMappingRequired As String, _
	 ByVal strTagGPSMappingCompleted As String, _
	 ByVal dtTagImportedDate As System.Nullable(Of Date), _
	 ByVal blnTagSentToNav As System.Nullable(Of Boolean))

		' The Try covers building the command as well as running it, so an error while binding a
		' parameter is wrapped the same way as an error from the server.
		Try


			' The nth bracketed column receives the nth @ placeholder, so adding, removing or
			' reordering a column means editing both lists in step and adding a matching parameter
			' below. Only placeholders appear in the text, so argument values never become part of
			' the SQL itself.
			Const strINSERT As String = _
			  "INSERT INTO [hTag] " & _
			  "([TagID], " & _
			  "[TagTagNo], " & _
			  "[TagRFiD], " & _
			  "[TagARGTReferenceNo], " & _
			  "[TagLocationCode], " & _
			  "[TagTestModel], " & _
			  "[TagPaddockNo], " & _
			  "[TagSeason], " & _
			  "[TagLotNo], " & _
			  "[TagLevel], " & _
			  "[TagSubAreaNo], " & _
			  "[TagGroupNo], " & _
			  "[TagBaleNo], " & _
			  "[TagNoofBales], " & _
			  "[TagNoofCores], " & _
			  "[TagTotalCoreWgt], " & _
			  "[TagNoofBaleTags], " & _
			  "[TagNoofTestLabels], " & _
			  "[TagCancelled], " & _
			  "[TagTestResult], " & _
			  "[TagTestLinesGenerated], " & _
			  "[TagDescription], " & _
			  "[TagInspector], " & _
			  "[TagScheduledInspectionDate], " & _
			  "[TagGrowerNo], " & _
			  "[TagGrowerName], " & _
			  "[TagPaddockName], " & _
			  "[TagPrintSequence], " & _
			  "[TagPrintSet], " & _
			  "[TagReceipted], " & _
			  "[TagDateCreated], " & _
			  "[TagTimeCreated], " & _
			  "[TagUserCreated], " & _
			  "[TagGPSMappingRequired], " & _
			  "[TagGPSMappingCompleted], " & _
			  "[TagImportedDate], " & _
			  "[TagSentToNav]) " & _
			  "VALUES " & _
			  "(@TagID, " & _
			  "@TagTagNo, " & _
			  "@TagRFiD, " & _
			  "@TagARGTReferenceNo, " & _
			  "@TagLocationCode, " & _
			  "@TagTestModel, " & _
			  "@TagPaddockNo, " & _
			  "@TagSeason, " & _
			  "@TagLotNo, " & _
			  "@TagLevel, " & _
			  "@TagSubAreaNo, " & _
			  "@TagGroupNo, " & _
			  "@TagBaleNo, " & _
			  "@TagNoofBales, " & _
			  "@TagNoofCores, " & _
			  "@TagTotalCoreWgt, " & _
			  "@TagNoofBaleTags, " & _
			  "@TagNoofTestLabels, " & _
			  "@TagCancelled, " & _
			  "@TagTestResult, " & _
			  "@TagTestLinesGenerated, " & _
			  "@TagDescription, " & _
			  "@TagInspector, " & _
			  "@TagScheduledInspectionDate, " & _
			  "@TagGrowerNo, " & _
			  "@TagGrowerName, " & _
			  "@TagPaddockName, " & _
			  "@TagPrintSequence, " & _
			  "@TagPrintSet, " & _
			  "@TagReceipted, " & _
			  "@TagDateCreated, " & _
			  "@TagTimeCreated, " & _
			  "@TagUserCreated, " & _
			  "@TagGPSMappingRequired, " & _
			  "@TagGPSMappingCompleted, " & _
			  "@TagImportedDate, " & _
			  "@TagSentToNav)"

			' Passing stTransaction is required when the connection has a pending transaction. The
			' Using block disposes only the command, even when an exception escapes, and leaves
			' the connection and transaction to the caller.
			Using scCommand As New SqlClient.SqlCommand(strINSERT, _
			 scConnection, stTransaction)

				' Guid is a value type, so this key always has a value and needs no NULL branch.
				' The caller chooses the key and none is generated here.
				scCommand.Parameters.Add("@TagID", SqlDbType.UniqueIdentifier).Value = _
				 guidTagID

				' Each string column follows this pattern. Only a Nothing reference becomes NULL,
				' while an empty string "" is not Nothing and is stored as an empty VarChar. For
				' example, strTagTagNo = Nothing stores NULL, but strTagTagNo = "" stores a
				' zero-length value. No size is given, so SqlClient sizes each VarChar from the
				' value it is given.
				If strTagTagNo Is Nothing Then
					scCommand.Parameters.Add("@TagTagNo", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagTagNo", SqlDbType.VarChar).Value = _
					 strTagTagNo
				End If

				If strTagRFiD Is Nothing Then
					scCommand.Parameters.Add("@TagRFiD", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagRFiD", SqlDbType.VarChar).Value = _
					 strTagRFiD
				End If

				If strTagARGTReferenceNo Is Nothing Then
					scCommand.Parameters.Add("@TagARGTReferenceNo", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagARGTReferenceNo", SqlDbType.VarChar).Value = _
					 strTagARGTReferenceNo
				End If

				If strTagLocationCode Is Nothing Then
					scCommand.Parameters.Add("@TagLocationCode", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagLocationCode", SqlDbType.VarChar).Value = _
					 strTagLocationCode
				End If

				If strTagTestModel Is Nothing Then
					scCommand.Parameters.Add("@TagTestModel", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagTestModel", SqlDbType.VarChar).Value = _
					 strTagTestModel
				End If

				If strTagPaddockNo Is Nothing Then
					scCommand.Parameters.Add("@TagPaddockNo", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagPaddockNo", SqlDbType.VarChar).Value = _
					 strTagPaddockNo
				End If

				' Each nullable column follows this pattern. Boxing an empty Nullable yields
				' Nothing, and SqlClient treats a parameter whose Value is Nothing as not supplied
				' rather than as NULL, which makes the command fail. The explicit DBNull.Value
				' branch avoids that. For example, intTagSeason = 5 boxes to the Integer 5 and is
				' sent as Int 5, while an empty intTagSeason is sent as NULL.
				If Not intTagSeason.HasValue Then
					scCommand.Parameters.Add("@TagSeason", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagSeason", SqlDbType.Int).Value = _
					 intTagSeason
				End If

				If strTagLotNo Is Nothing Then
					scCommand.Parameters.Add("@TagLotNo", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagLotNo", SqlDbType.VarChar).Value = _
					 strTagLotNo
				End If

				If strTagLevel Is Nothing Then
					scCommand.Parameters.Add("@TagLevel", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagLevel", SqlDbType.VarChar).Value = _
					 strTagLevel
				End If

				If Not intTagSubAreaNo.HasValue Then
					scCommand.Parameters.Add("@TagSubAreaNo", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagSubAreaNo", SqlDbType.Int).Value = _
					 intTagSubAreaNo
				End If

				If Not intTagGroupNo.HasValue Then
					scCommand.Parameters.Add("@TagGroupNo", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagGroupNo", SqlDbType.Int).Value = _
					 intTagGroupNo
				End If

				If Not intTagBaleNo.HasValue Then
					scCommand.Parameters.Add("@TagBaleNo", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagBaleNo", SqlDbType.Int).Value = _
					 intTagBaleNo
				End If

				If Not intTagNoofBales.HasValue Then
					scCommand.Parameters.Add("@TagNoofBales", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagNoofBales", SqlDbType.Int).Value = _
					 intTagNoofBales
				End If

				If Not intTagNoofCores.HasValue Then
					scCommand.Parameters.Add("@TagNoofCores", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagNoofCores", SqlDbType.Int).Value = _
					 intTagNoofCores
				End If

				' The Double is sent as SQL float, which holds the same eight-byte floating-point
				' value, so no rounding happens at binding.
				If Not dblTagTotalCoreWgt.HasValue Then
					scCommand.Parameters.Add("@TagTotalCoreWgt", SqlDbType.Float).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagTotalCoreWgt", SqlDbType.Float).Value = _
					 dblTagTotalCoreWgt
				End If

				If Not intTagNoofBaleTags.HasValue Then
					scCommand.Parameters.Add("@TagNoofBaleTags", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagNoofBaleTags", SqlDbType.Int).Value = _
					 intTagNoofBaleTags
				End If

				If Not intTagNoofTestLabels.HasValue Then
					scCommand.Parameters.Add("@TagNoofTestLabels", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagNoofTestLabels", SqlDbType.Int).Value = _
					 intTagNoofTestLabels
				End If

				If strTagCancelled Is Nothing Then
					scCommand.Parameters.Add("@TagCancelled", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagCancelled", SqlDbType.VarChar).Value = _
					 strTagCancelled
				End If

				If strTagTestResult Is Nothing Then
					scCommand.Parameters.Add("@TagTestResult", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagTestResult", SqlDbType.VarChar).Value = _
					 strTagTestResult
				End If

				If strTagTestLinesGenerated Is Nothing Then
					scCommand.Parameters.Add("@TagTestLinesGenerated", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagTestLinesGenerated", SqlDbType.VarChar).Value = _
					 strTagTestLinesGenerated
				End If

				If strTagDescription Is Nothing Then
					scCommand.Parameters.Add("@TagDescription", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagDescription", SqlDbType.VarChar).Value = _
					 strTagDescription
				End If

				If strTagInspector Is Nothing Then
					scCommand.Parameters.Add("@TagInspector", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagInspector", SqlDbType.VarChar).Value = _
					 strTagInspector
				End If

				' Although the name suggests a date, this value is a String bound as VarChar, so
				' whatever text the caller passes is stored unchanged and nothing here parses or
				' checks it as a date.
				If strTagScheduledInspectionDate Is Nothing Then
					scCommand.Parameters.Add("@TagScheduledInspectionDate", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagScheduledInspectionDate", SqlDbType.VarChar).Value = _
					 strTagScheduledInspectionDate
				End If

				If Not intTagGrowerNo.HasValue Then
					scCommand.Parameters.Add("@TagGrowerNo", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagGrowerNo", SqlDbType.Int).Value = _
					 intTagGrowerNo
				End If

				If strTagGrowerName Is Nothing Then
					scCommand.Parameters.Add("@TagGrowerName", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagGrowerName", SqlDbType.VarChar).Value = _
					 strTagGrowerName
				End If

				If strTagPaddockName Is Nothing Then
					scCommand.Parameters.Add("@TagPaddockName", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagPaddockName", SqlDbType.VarChar).Value = _
					 strTagPaddockName
				End If

				If Not intTagPrintSequence.HasValue Then
					scCommand.Parameters.Add("@TagPrintSequence", SqlDbType.Int).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagPrintSequence", SqlDbType.Int).Value = _
					 intTagPrintSequence
				End If

				If strTagPrintSet Is Nothing Then
					scCommand.Parameters.Add("@TagPrintSet", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagPrintSet", SqlDbType.VarChar).Value = _
					 strTagPrintSet
				End If

				If strTagReceipted Is Nothing Then
					scCommand.Parameters.Add("@TagReceipted", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagReceipted", SqlDbType.VarChar).Value = _
					 strTagReceipted
				End If

				' Date created and time created are bound as two separate DateTime parameters,
				' each carrying a full .NET DateTime. A value outside the range of SQL Server's
				' datetime type fails when the command executes, and the catch below wraps that
				' failure.
				If Not dtTagDateCreated.HasValue Then
					scCommand.Parameters.Add("@TagDateCreated", SqlDbType.DateTime).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagDateCreated", SqlDbType.DateTime).Value = _
					 dtTagDateCreated
				End If

				' This parameter follows the same NULL rule as the date above, and both take
				' whatever date and time parts the caller's values hold.
				If Not dtTagTimeCreated.HasValue Then
					scCommand.Parameters.Add("@TagTimeCreated", SqlDbType.DateTime).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagTimeCreated", SqlDbType.DateTime).Value = _
					 dtTagTimeCreated
				End If

				If strTagUserCreated Is Nothing Then
					scCommand.Parameters.Add("@TagUserCreated", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagUserCreated", SqlDbType.VarChar).Value = _
					 strTagUserCreated
				End If

				If strTagGPSMappingRequired Is Nothing Then
					scCommand.Parameters.Add("@TagGPSMappingRequired", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagGPSMappingRequired", SqlDbType.VarChar).Value = _
					 strTagGPSMappingRequired
				End If

				If strTagGPSMappingCompleted Is Nothing Then
					scCommand.Parameters.Add("@TagGPSMappingCompleted", SqlDbType.VarChar).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagGPSMappingCompleted", SqlDbType.VarChar).Value = _
					 strTagGPSMappingCompleted
				End If

				If Not dtTagImportedDate.HasValue Then
					scCommand.Parameters.Add("@TagImportedDate", SqlDbType.DateTime).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagImportedDate", SqlDbType.DateTime).Value = _
					 dtTagImportedDate
				End If

				' The Boolean maps to Bit, with True stored as 1 and False as 0. An empty Nullable
				' stores NULL, so the column can hold three states.
				If Not blnTagSentToNav.HasValue Then
					scCommand.Parameters.Add("@TagSentToNav", SqlDbType.Bit).Value = DBNull.Value
				Else
					scCommand.Parameters.Add("@TagSentToNav", SqlDbType.Bit).Value = _
					 blnTagSentToNav
				End If

				' The affected-row count that ExecuteNonQuery returns is discarded. If the server
				' rejects the row, for example on a key or constraint violation, the SqlException
				' reaches the general catch below. Success means only that the row is written
				' inside the transaction, and it stays uncommitted until the caller commits.
				scCommand.ExecuteNonQuery()

			End Using

		Catch thEx As Threading.ThreadAbortException
			' Do not alter or handle exception

			Throw

		Catch exError As Exception
			' The ThreadAbortException catch must stay ahead of this general catch, or thread
			' aborts would also be wrapped here. Every other error becomes an ApplicationException
			' whose message starts with the method and table name and appends the original
			' message, and the original exception is kept as InnerException for its type and
			' stack. Nothing is rolled back here, so after this exception the caller must decide
			' what happens to the transaction.
			Throw New ApplicationException( _
			  "clsDbhTag.Insert: " & _
			  "Error inserting record to table ""hTag"": " & _
			  exError.Message, exError)

		End Try

	End Sub

#End Region

End Class
