' Inserts one row into the hTag table using an open SqlConnection that the caller supplies, with
' the caller also providing the row's TagID. A single INSERT statement names each column with a
' matching @ placeholder. One typed SqlParameter is then added per placeholder, turning a Nothing
' string or an empty Nullable into DBNull. The statement runs once with ExecuteNonQuery. Any
' failure reaches the caller as an ApplicationException that wraps the original error, except a
' thread abort, which passes through unchanged.
Option Strict On
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient


Partial Friend NotInheritable Class clsDbhTag

#Region " Methods "

  ''' <summary>
  ''' The caller owns scConnection and must open it beforehand, because nothing here opens or closes
  ''' it. The method only creates and disposes its own command. The command's Transaction property
  ''' is never set, so the insert runs on the connection as it stands. Each of the 37 value
  ''' arguments maps to exactly one column. Strings travel as VarChar, Nullable(Of Int32) as Int,
  ''' Nullable(Of Double) as Float, Nullable(Of DateTime) as DateTime and Nullable(Of Boolean) as
  ''' Bit.
  ''' </summary>
  Friend Shared Overloads Sub Insert(ByVal scConnection As SqlConnection, _
      ByVal guidTagID As Guid, _
      ByVal strTagTagNo As String, _
      ByVal strTagRFiD As String, _
      ByVal strTagARGTReferenceNo As String, _
      ByVal strTagLocationCode As String, _
      ByVal strTagTestModel As String, _
      ByVal strTagPaddockNo As String, _
      ByVal intTagSeason As Nullable(Of Int32), _
      ByVal strTagLotNo As String, _
      ByVal strTagLevel As String, _
      ByVal intTagSubAreaNo As Nullable(Of Int32), _
      ByVal intTagGroupNo As Nullable(Of Int32), _
      ByVal intTagBaleNo As Nullable(Of Int32), _
      ByVal intTagNoofBales As Nullable(Of Int32), _
      ByVal intTagNoofCores As Nullable(Of Int32), _
      ByVal dblTagTotalCoreWgt As Nullable(Of Double), _
      ByVal intTagNoofBaleTags As Nullable(Of Int32), _
      ByVal intTagNoofTestLabels As Nullable(Of Int32), _
      ByVal strTagCancelled As String, _
      ByVal strTagTestResult As String, _
      ByVal strTagTestLinesGenerated As String, _
      ByVal strTagDescription As String, _
      ByVal strTagInspector As String, _
      ByVal strTagScheduledInspectionDate As String, _
      ByVal intTagGrowerNo As Nullable(Of Int32), _
      ByVal strTagGrowerName As String, _
      ByVal strTagPaddockName As String, _
      ByVal intTagPrintSequence As Nullable(Of Int32), _
      ByVal strTagPrintSet As String, _
      ByVal strTagReceipted As String, _
      ByVal dtTagDateCreated As Nullable(Of DateTime), _
      ByVal dtTagTimeCreated As Nullable(Of DateTime), _
      ByVal strTagUserCreated As String, _
      ByVal strTagGPSMappingRequired As String, _
      ByVal strTagGPSMappingCompleted As String, _
      ByVal dtTagImportedDate As Nullable(Of DateTime), _
      ByVal blnTagSentToNav As Nullable(Of Boolean))

    ' The whole build-and-execute sequence sits in this Try so that parameter errors and database
    ' errors both end in the same wrapped exception below.
    Try

      ' Columns and VALUES placeholders are matched by position: the Nth placeholder fills the Nth
      ' column, giving 37 of each. To add or remove a column, change the column list, the
      ' placeholder list, the method signature and the parameter block together. A placeholder
      ' with no parameter added, or a parameter whose name is misspelt, makes the statement fail
      ' when it executes.
      Dim strSQL As String = "INSERT INTO [hTag] " & _
          "([TagID], [TagTagNo], [TagRFiD], [TagARGTReferenceNo], " & _
          "[TagLocationCode], [TagTestModel], [TagPaddockNo], [TagSeason], " & _
          "[TagLotNo], [TagLevel], [TagSubAreaNo], [TagGroupNo], [TagBaleNo], " & _
          "[TagNoofBales], [TagNoofCores], [TagTotalCoreWgt], [TagNoofBaleTags], " & _
          "[TagNoofTestLabels], [TagCancelled], [TagTestResult], [TagTestLinesGenerated], " & _
          "[TagDescription], [TagInspector], [TagScheduledInspectionDate], " & _
          "[TagGrowerNo], [TagGrowerName], [TagPaddockName], [TagPrintSequence], " & _
          "[TagPrintSet], [TagReceipted], [TagDateCreated], [TagTimeCreated], " & _
          "[TagUserCreated], [TagGPSMappingRequired], [TagGPSMappingCompleted], " & _
          "[TagImportedDate], [TagSentToNav]) " & _
          "VALUES " & _
          "(@TagID, @TagTagNo, @TagRFiD, @TagARGTReferenceNo, @TagLocationCode, @TagTestModel, @TagPaddockNo, @TagSeason, " & _
          "@TagLotNo, @TagLevel, @TagSubAreaNo, @TagGroupNo, @TagBaleNo, @TagNoofBales, @TagNoofCores, @TagTotalCoreWgt, " & _
          "@TagNoofBaleTags, @TagNoofTestLabels, @TagCancelled, @TagTestResult, @TagTestLinesGenerated, " & _
          "@TagDescription, @TagInspector, @TagScheduledInspectionDate, @TagGrowerNo, @TagGrowerName, @TagPaddockName, " & _
          "@TagPrintSequence, @TagPrintSet, @TagReceipted, @TagDateCreated, @TagTimeCreated, @TagUserCreated, " & _
          "@TagGPSMappingRequired, @TagGPSMappingCompleted, @TagImportedDate, @TagSentToNav)"

      ' The Using block disposes the command even when ExecuteNonQuery throws. The connection it
      ' borrows is left open for the caller.
      Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)

        ' TagID is a plain Guid, not a Nullable, so this parameter never takes the DBNull path and
        ' every inserted row gets the identifier exactly as passed.
        cmdToExecute.Parameters.Add("@TagID", SqlDbType.UniqueIdentifier).Value = guidTagID

        ' String arguments follow one rule: Nothing becomes DBNull, so the column is stored as
        ' NULL. Any other string, including an empty one, is sent unchanged. No Size is set on
        ' these VarChar parameters, so SqlClient infers the length from the value. Any column
        ' limit is enforced by the database at execute time, not here.
        If strTagTagNo Is Nothing Then
          cmdToExecute.Parameters.Add("@TagTagNo", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagTagNo", SqlDbType.VarChar).Value = strTagTagNo
        End If

        If strTagRFiD Is Nothing Then
          cmdToExecute.Parameters.Add("@TagRFiD", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagRFiD", SqlDbType.VarChar).Value = strTagRFiD
        End If

        If strTagARGTReferenceNo Is Nothing Then
          cmdToExecute.Parameters.Add("@TagARGTReferenceNo", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagARGTReferenceNo", SqlDbType.VarChar).Value = strTagARGTReferenceNo
        End If

        If strTagLocationCode Is Nothing Then
          cmdToExecute.Parameters.Add("@TagLocationCode", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagLocationCode", SqlDbType.VarChar).Value = strTagLocationCode
        End If

        If strTagTestModel Is Nothing Then
          cmdToExecute.Parameters.Add("@TagTestModel", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagTestModel", SqlDbType.VarChar).Value = strTagTestModel
        End If

        If strTagPaddockNo Is Nothing Then
          cmdToExecute.Parameters.Add("@TagPaddockNo", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagPaddockNo", SqlDbType.VarChar).Value = strTagPaddockNo
        End If

        ' Nullable numeric arguments are tested with HasValue rather than Is Nothing. For example,
        ' intTagSeason = Nothing sends DBNull, while a value of 12 is boxed to the Int32 12 and
        ' sent as an Int.
        If Not intTagSeason.HasValue Then
          cmdToExecute.Parameters.Add("@TagSeason", SqlDbType.Int).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagSeason", SqlDbType.Int).Value = intTagSeason
        End If

        If strTagLotNo Is Nothing Then
          cmdToExecute.Parameters.Add("@TagLotNo", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagLotNo", SqlDbType.VarChar).Value = strTagLotNo
        End If

        If strTagLevel Is Nothing Then
          cmdToExecute.Parameters.Add("@TagLevel", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagLevel", SqlDbType.VarChar).Value = strTagLevel
        End If

        If Not intTagSubAreaNo.HasValue Then
          cmdToExecute.Parameters.Add("@TagSubAreaNo", SqlDbType.Int).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagSubAreaNo", SqlDbType.Int).Value = intTagSubAreaNo
        End If

        If Not intTagGroupNo.HasValue Then
          cmdToExecute.Parameters.Add("@TagGroupNo", SqlDbType.Int).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagGroupNo", SqlDbType.Int).Value = intTagGroupNo
        End If

        If Not intTagBaleNo.HasValue Then
          cmdToExecute.Parameters.Add("@TagBaleNo", SqlDbType.Int).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagBaleNo", SqlDbType.Int).Value = intTagBaleNo
        End If

        If Not intTagNoofBales.HasValue Then
          cmdToExecute.Parameters.Add("@TagNoofBales", SqlDbType.Int).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagNoofBales", SqlDbType.Int).Value = intTagNoofBales
        End If

        If Not intTagNoofCores.HasValue Then
          cmdToExecute.Parameters.Add("@TagNoofCores", SqlDbType.Int).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagNoofCores", SqlDbType.Int).Value = intTagNoofCores
        End If

        ' This weight is the only floating-point field. SqlDbType.Float is a 64-bit value, so a
        ' Double such as 12.5 reaches the column without being narrowed.
        If Not dblTagTotalCoreWgt.HasValue Then
          cmdToExecute.Parameters.Add("@TagTotalCoreWgt", SqlDbType.Float).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagTotalCoreWgt", SqlDbType.Float).Value = dblTagTotalCoreWgt
        End If

        If Not intTagNoofBaleTags.HasValue Then
          cmdToExecute.Parameters.Add("@TagNoofBaleTags", SqlDbType.Int).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagNoofBaleTags", SqlDbType.Int).Value = intTagNoofBaleTags
        End If

        If Not intTagNoofTestLabels.HasValue Then
          cmdToExecute.Parameters.Add("@TagNoofTestLabels", SqlDbType.Int).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagNoofTestLabels", SqlDbType.Int).Value = intTagNoofTestLabels
        End If

        If strTagCancelled Is Nothing Then
          cmdToExecute.Parameters.Add("@TagCancelled", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagCancelled", SqlDbType.VarChar).Value = strTagCancelled
        End If

        If strTagTestResult Is Nothing Then
          cmdToExecute.Parameters.Add("@TagTestResult", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagTestResult", SqlDbType.VarChar).Value = strTagTestResult
        End If

        If strTagTestLinesGenerated Is Nothing Then
          cmdToExecute.Parameters.Add("@TagTestLinesGenerated", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagTestLinesGenerated", SqlDbType.VarChar).Value = strTagTestLinesGenerated
        End If

        If strTagDescription Is Nothing Then
          cmdToExecute.Parameters.Add("@TagDescription", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagDescription", SqlDbType.VarChar).Value = strTagDescription
        End If

        If strTagInspector Is Nothing Then
          cmdToExecute.Parameters.Add("@TagInspector", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagInspector", SqlDbType.VarChar).Value = strTagInspector
        End If

        ' Although the name suggests a date, this value is typed as a String and sent as VarChar.
        ' Whatever text the caller supplies is stored without any parsing or date validation here.
        If strTagScheduledInspectionDate Is Nothing Then
          cmdToExecute.Parameters.Add("@TagScheduledInspectionDate", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagScheduledInspectionDate", SqlDbType.VarChar).Value = strTagScheduledInspectionDate
        End If

        If Not intTagGrowerNo.HasValue Then
          cmdToExecute.Parameters.Add("@TagGrowerNo", SqlDbType.Int).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagGrowerNo", SqlDbType.Int).Value = intTagGrowerNo
        End If

        If strTagGrowerName Is Nothing Then
          cmdToExecute.Parameters.Add("@TagGrowerName", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagGrowerName", SqlDbType.VarChar).Value = strTagGrowerName
        End If

        If strTagPaddockName Is Nothing Then
          cmdToExecute.Parameters.Add("@TagPaddockName", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagPaddockName", SqlDbType.VarChar).Value = strTagPaddockName
        End If

        If Not intTagPrintSequence.HasValue Then
          cmdToExecute.Parameters.Add("@TagPrintSequence", SqlDbType.Int).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagPrintSequence", SqlDbType.Int).Value = intTagPrintSequence
        End If

        If strTagPrintSet Is Nothing Then
          cmdToExecute.Parameters.Add("@TagPrintSet", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagPrintSet", SqlDbType.VarChar).Value = strTagPrintSet
        End If

        If strTagReceipted Is Nothing Then
          cmdToExecute.Parameters.Add("@TagReceipted", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagReceipted", SqlDbType.VarChar).Value = strTagReceipted
        End If

        ' The creation date and the creation time are separate parameters, and each carries a full
        ' DateTime. Neither is trimmed to only its date or only its time part before it is sent,
        ' so each column receives the value exactly as the caller passed it.
        If Not dtTagDateCreated.HasValue Then
          cmdToExecute.Parameters.Add("@TagDateCreated", SqlDbType.DateTime).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagDateCreated", SqlDbType.DateTime).Value = dtTagDateCreated
        End If

        ' This parameter follows the same HasValue rule as TagDateCreated. Each of the two can be
        ' NULL independently of the other.
        If Not dtTagTimeCreated.HasValue Then
          cmdToExecute.Parameters.Add("@TagTimeCreated", SqlDbType.DateTime).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagTimeCreated", SqlDbType.DateTime).Value = dtTagTimeCreated
        End If

        If strTagUserCreated Is Nothing Then
          cmdToExecute.Parameters.Add("@TagUserCreated", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagUserCreated", SqlDbType.VarChar).Value = strTagUserCreated
        End If

        If strTagGPSMappingRequired Is Nothing Then
            cmdToExecute.Parameters.Add("@TagGPSMappingRequired", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagGPSMappingRequired", SqlDbType.VarChar).Value = strTagGPSMappingRequired
        End If

        If strTagGPSMappingCompleted Is Nothing Then
          cmdToExecute.Parameters.Add("@TagGPSMappingCompleted", SqlDbType.VarChar).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagGPSMappingCompleted", SqlDbType.VarChar).Value = strTagGPSMappingCompleted
        End If

        If Not dtTagImportedDate.HasValue Then
          cmdToExecute.Parameters.Add("@TagImportedDate", SqlDbType.DateTime).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagImportedDate", SqlDbType.DateTime).Value = dtTagImportedDate
        End If

        ' A Nullable(Of Boolean) maps to Bit, which gives three outcomes: True is stored as 1,
        ' False as 0, and an empty value as NULL.
        If Not blnTagSentToNav.HasValue Then
          cmdToExecute.Parameters.Add("@TagSentToNav", SqlDbType.Bit).Value = System.DBNull.Value
        Else
          cmdToExecute.Parameters.Add("@TagSentToNav", SqlDbType.Bit).Value = blnTagSentToNav
        End If

        ' ExecuteNonQuery returns the number of affected rows, but the method discards that count.
        ' A successful return with no exception is the only signal that the row was written. A
        ' duplicate TagID, a constraint violation or a closed connection raises an exception here
        ' instead.
        cmdToExecute.ExecuteNonQuery()

      End Using

    Catch ex As System.Threading.ThreadAbortException

      ' This Catch must come before the general Exception catch. Otherwise a thread abort would be
      ' caught there and wrapped as an ApplicationException. The bare Throw re-raises it with its
      ' original stack.
      Throw


    Catch ex As Exception

      ' Every other failure, whether from the database or from building the parameters, is
      ' rethrown as an ApplicationException. Its message names the method and the table and
      ' appends the original message, and the original exception is kept as InnerException for
      ' callers that need the database error details.
      Throw New ApplicationException("clsDbhTag.Insert: Error inserting record to table ""hTag"": " & ex.Message, ex)

    End Try

  End Sub


#End Region

End Class
