Imports Lanlerix.Controls.Common
Imports System.Windows.Forms
Imports Lanlerix.Common
Imports System.Data.SqlClient

Namespace Controls
    ''' <summary>
    ''' Binds a set of idsControl controls to one database record. It builds SQL text from the
    ''' template properties by swapping parameter and field names for literal values, and it moves
    ''' through view, add, edit and delete modes as CommandClick receives commands.
    ''' </summary>
    Public Class dsTextBoxManager
        Implements iCommand

        ''' <summary>
        ''' Raised with True after a successful insert or delete, and with False after a successful
        ''' update.
        ''' </summary>
        Public Event ParentRefresh(ByRef State As Boolean)
        Public Event BeforeOperation(ByVal command As Stale.CommandType)
        ''' <summary>
        ''' For Refresh, CancelEdit, Add, Edit and Close, Mode is the mode held before the command,
        ''' because CurrentCommandMode changes only after the event. Save passes Add or Edit
        ''' explicitly.
        ''' </summary>
        Public Event AfterOperation(ByVal command As Stale.CommandType, ByVal Mode As Stale.CommandMode)
        ''' <summary>
        ''' When True, Show also copies columns of the loaded row into matching parameters.
        ''' </summary>
        Public FillParameters As Boolean = False

        ''' <summary>
        ''' Returns at once, raising no events, until AddControls has run. Cancel is both input and
        ''' output: on Save a True input drops the edit without writing, and any command that fails
        ''' validation, is refused by the user or fails in the database leaves it True.
        ''' </summary>
        Public Sub CommandClick(ByVal Command As Stale.CommandType, ByVal OptionalParameter As String, ByRef Cancel As Boolean) Implements iCommand.CommandClick
            If _controls Is Nothing Then
                Return
            End If
            RaiseEvent BeforeOperation(Command)
            Select Case Command
                Case Stale.CommandType.Refresh
                    Show()
                    RaiseEvent AfterOperation(Command, CurrentCommandMode)
                    CurrentCommandMode = Stale.CommandMode.View
                Case Stale.CommandType.CancelEdit
                    Show()
                    SetEditMode(False)
                    RaiseEvent AfterOperation(Command, CurrentCommandMode)
                    CurrentCommandMode = Stale.CommandMode.View
                Case Stale.CommandType.Add
                    Clear()
                    SetEditMode(True)
                    RaiseEvent AfterOperation(Command, CurrentCommandMode)
                    CurrentCommandMode = Stale.CommandMode.Add
                    ' Focuses the first registered control, so Add and Edit need at least one
                    ' control, and that control must be a Control.
                    CType(_controls(0), Control).Select()
                Case Stale.CommandType.Edit
                    ' Only controls with empty Text get their default, so values loaded by Show
                    ' are kept for editing.
                    SetDefaultValue()
                    SetEditMode(True)
                    RaiseEvent AfterOperation(Command, CurrentCommandMode)
                    CurrentCommandMode = Stale.CommandMode.Edit
                    CType(_controls(0), Control).Select()
                Case Stale.CommandType.Delete
                    ' Delete is refused unless the last Show found a row.
                    Cancel = Not (IsRecord())
                    If Not Cancel Then
                        ' IIf returns Object; answering Yes gives Cancel = False, and any other
                        ' answer cancels.
                        Cancel = IIf(MsgBox("Na pewno usunąć element?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Ostrzeżenie") = MsgBoxResult.Yes, False, True)
                    End If
                    If Cancel Then
                        Exit Sub
                    End If
                    CurrentCommandMode = Stale.CommandMode.Delete
                    Cancel = Not (Delete())
                    If Not Cancel Then
                        ' Clears the key after deletion, so a later Refresh selects with ID 0.
                        ' This needs a parameter named @ID to exist.
                        ParameterCollection("@ID").Value = 0
                        RaiseEvent AfterOperation(Command, CurrentCommandMode)
                        RaiseEvent ParentRefresh(True)
                        CurrentCommandMode = Stale.CommandMode.View
                    End If
                Case Stale.CommandType.Save
                    If Cancel Then
                        CurrentCommandMode = Stale.CommandMode.View
                        SetEditMode(False)
                        Exit Sub
                    End If

                    ' Validate returns True when something is wrong, so its result can be assigned
                    ' straight to Cancel.
                    Cancel = Validate()
                    If Cancel Then
                        MsgBox("Istnieją nie poprawione błedy w fomularzu", MsgBoxStyle.Critical, "Sprawdź błędy")
                        Exit Sub
                    End If

                    ' In any mode other than Add or Edit, nothing is written and Cancel stays
                    ' False, so the code below simply returns to view mode.
                    Select Case CurrentCommandMode
                        Case Stale.CommandMode.Add
                            Cancel = Not (Insert())
                            If Not Cancel Then
                                RaiseEvent AfterOperation(Command, Stale.CommandMode.Add)
                                RaiseEvent ParentRefresh(True)
                            End If
                        Case Stale.CommandMode.Edit
                            Cancel = Not (Update())
                            If Not Cancel Then
                                RaiseEvent AfterOperation(Command, Stale.CommandMode.Edit)
                                RaiseEvent ParentRefresh(False)
                            End If
                    End Select

                    If Not Cancel Then
                        CurrentCommandMode = Stale.CommandMode.View
                        SetEditMode(False)
                    End If
                Case Stale.CommandType.Close
                    ' Close changes no mode or data; it only notifies listeners.
                    RaiseEvent AfterOperation(Command, CurrentCommandMode)
                Case Else
            End Select
        End Sub

        <System.ComponentModel.Browsable(False)> _
        Public Property CurrentCommandMode() As Stale.CommandMode Implements iCommand.CurrentCommandMode
            Get
                Return _CurrentCommandMode
            End Get
            Set(ByVal Value As Stale.CommandMode)
                _CurrentCommandMode = Value
            End Set
        End Property

        ''' <summary>
        ''' Passed to every ADONET call made by this class.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return _CN
            End Get
            Set(ByVal Value As String)
                _CN = Value
            End Set
        End Property

        ''' <summary>
        ''' Template run by Show; parameter names in it are replaced by literal values before
        ''' execution.
        ''' </summary>
        Public Property SqlSelect() As String
            Get
                Return _SqlSelect
            End Get
            Set(ByVal Value As String)
                _SqlSelect = Value
            End Set
        End Property
        Private _CurrentCommandMode As Stale.CommandMode
        Private _CN As String
        Private _SqlSelect As String
        Private _SqlInsert As String
        Private _SqlUpdate As String
        Private _SqlDelete As String
        Private _TableName As String
        ''' <summary>
        ''' Stays Nothing until AddControls runs. Most methods loop over it without a check, so only
        ''' CommandClick is guarded against an empty manager.
        ''' </summary>
        Private _controls() As idsControl

        Public Property SqlInsert() As String
            Get
                Return _SqlInsert
            End Get
            Set(ByVal Value As String)
                _SqlInsert = Value
            End Set
        End Property

        Public Property SqlUpdate() As String
            Get
                Return _SqlUpdate
            End Get
            Set(ByVal Value As String)
                _SqlUpdate = Value
            End Set
        End Property

        Public Property SqlDelete() As String
            Get
                Return _SqlDelete
            End Get
            Set(ByVal Value As String)
                _SqlDelete = Value
            End Set
        End Property

        Public Property TableName() As String
            Get
                Return _TableName
            End Get
            Set(ByVal Value As String)
                _TableName = Value
            End Set
        End Property

        ''' <summary>
        ''' Never executed here. Its Parameters collection only holds the names and values that
        ''' SetParameters writes into the SQL text.
        ''' </summary>
        Private cmd As New SqlCommand

        Public Sub New()

        End Sub
        ''' <summary>
        ''' After this call _controls is Nothing, so CommandClick returns immediately from then on.
        ''' </summary>
        Public Sub Dispose()
            cmd.Dispose()
            _controls = Nothing
        End Sub

        ''' <summary>
        ''' Keeps the caller's array itself, so later changes to that array are seen here.
        ''' </summary>
        Public Sub AddControls(ByVal ControlArray() As idsControl)
            _controls = ControlArray
        End Sub


        Public Sub AddControls(ByVal Controls As ArrayList)
            ' An empty list gives a zero-length array. CopyTo throws if any element cannot be cast
            ' to idsControl.
            ReDim _controls(Controls.Count - 1)
            Controls.CopyTo(_controls)
        End Sub
        ''' <summary>
        ''' Each argument is either registered itself, or its child controls are searched
        ''' depth-first. The search never looks inside an idsControl, and the order found decides
        ''' which control Add and Edit focus first.
        ''' </summary>
        Public Sub AddControls(ByVal ParamArray Frm() As Control)
            Dim lst As New ArrayList, i As Integer
            For i = 0 To Frm.Length - 1
                If TypeOf Frm(i) Is idsControl Then
                    lst.Add(Frm(i))
                Else
                    For Each ctrl As Control In Frm(i).Controls
                        If TypeOf ctrl Is idsControl Then
                            lst.Add(ctrl)
                        Else
                            AddControls(ctrl, lst)
                        End If
                    Next
                End If
            Next
            AddControls(lst)
        End Sub
        ''' <summary>
        ''' Recursive helper; it fills lst in Controls order.
        ''' </summary>
        Public Sub AddControls(ByVal Ctrl As Control, ByRef lst As ArrayList)
            For Each ctrl1 As Control In Ctrl.Controls
                If TypeOf ctrl1 Is idsControl Then
                    lst.Add(ctrl1)
                Else
                    AddControls(ctrl1, lst)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Callers add parameters here before use; these parameters are the only values
        ''' SetParameters can place in the SQL.
        ''' </summary>
        Public ReadOnly Property ParameterCollection() As SqlParameterCollection
            Get
                Return cmd.Parameters
            End Get
        End Property


        Private _EditMode As Boolean = False
        ''' <summary>
        ''' Set only by Show: True when the select returned a row, False when it returned none. A
        ''' failed query leaves it unchanged.
        ''' </summary>
        Private _IsRecord As Boolean = False

        Public ReadOnly Property EditMode() As Boolean
            Get
                Return _EditMode
            End Get
        End Property

        ''' <summary>
        ''' Also True when no controls are registered, because the loop then has nothing to reject.
        ''' </summary>
        Public ReadOnly Property FieldsEmpty() As Boolean
            Get
                Return (IsAllFieldsEmpty)
            End Get
        End Property
        ''' <summary>
        ''' Keeps the manager's flag and every control's flag in step.
        ''' </summary>
        Private Sub SetEditMode(ByVal State As Boolean)
            Dim ctrl As idsControl
            _EditMode = State

            For Each ctrl In _controls
                ctrl.EditMode = State
            Next
        End Sub

        ''' <summary>
        ''' Used by Add; it uses DefaultValue, unlike FieldsClear, which blanks every control.
        ''' </summary>
        Private Sub Clear()
            Dim ctrl As idsControl
            For Each ctrl In _controls
                ctrl.Value = ctrl.DefaultValue
            Next
        End Sub

        Private ReadOnly Property IsAllFieldsEmpty() As Boolean
            Get
                Dim ctrl As idsControl
                For Each ctrl In _controls
                    ' A Text made only of spaces counts as empty.
                    If Not (CType(ctrl, Control).Text.Trim = "") Then
                        Return False
                    End If
                Next
                Return True
            End Get
        End Property
        Private Sub SetDefaultValue()
            Dim ctrl As idsControl
            For Each ctrl In _controls
                If CType(ctrl, Control).Text = "" Then
                    ctrl.Value = ctrl.DefaultValue
                End If
            Next
        End Sub

        ''' <summary>
        ''' Every control is validated, even after the first failure, so each one can show its own
        ''' error. Focus ends on the last invalid control, and a failed Select is ignored.
        ''' </summary>
        Public Function Validate() As Boolean
            Dim ctrl As idsControl, Fault As Boolean = False
            For Each ctrl In _controls
                ctrl.Validate()
                If Not (ctrl.IsValid) Then
                    Try
                        CType(ctrl, Control).Select()
                    Catch
                    End Try

                    Fault = True
                End If
            Next
            Validate = Fault
        End Function
        ''' <summary>
        ''' Fills controls from the first row only. Controls with an empty DbFieldName are left as
        ''' they are, and any exception is reported through ShowError.
        ''' </summary>
        Private Sub Show()
            Try
                Dim tb As DataTable = ADONET.GetQuery(ConnectionString, SetParameters(SqlSelect), False, "ADO.NET")
                ' With no row, every control is blanked, rather than reset to its default.
                If tb.Rows.Count = 0 Then
                    Dim ctrl As idsControl
                    For Each ctrl In _controls
                        ctrl.Value = ""
                    Next
                    _IsRecord = False
                Else
                    Dim c As idsControl
                    For Each c In _controls
                        If Not (c.DbFieldName = "") Then
                            c.Value = ADONET.CorrectNull(tb.Rows(0).Item(c.DbFieldName), "")
                        End If

                    Next
                    If FillParameters Then
                        Dim prm As SqlParameter, Name As String
                        For Each prm In ParameterCollection
                            Name = prm.ParameterName.Replace("@", "")
                            ' IndexOf returns -1 when "ID" is absent and 0 when the name starts
                            ' with it, so both are filled. For example, "@Name" (-1) and "@ID" (0)
                            ' are taken from the row, while "@KlientID" (6) keeps its value.
                            If Name.ToUpper.IndexOf("ID") <= 0 Then
                                Try
                                    ' A parameter with no matching column keeps its value, because
                                    ' the error is ignored.
                                    prm.Value = ADONET.CorrectNull(tb.Rows(0).Item(Name), "")
                                Catch
                                End Try
                                If prm.Value.GetType Is GetType(Boolean) Then
                                    ' In VB, CInt(True) is -1 and CInt(False) is 0, so Boolean
                                    ' columns come back as integers.
                                    prm.Value = CInt(prm.Value)
                                End If
                            End If
                        Next
                    End If
                    _IsRecord = True
                End If
            Catch
                ADONET.ShowError()
            End Try
        End Sub

        Private Function Update() As Boolean
            Try
                Dim sql As String = SqlUpdate
                ' Parameters are replaced before field values, so when a parameter and a field
                ' share a name, the parameter's value is used.
                sql = SetParameters(sql)
                sql = SetFieldValue(sql)

                ADONET.ExecuteQuery(ConnectionString, sql, False)
                Update = True
            Catch
                ADONET.ShowError()
                Exit Try
            End Try
        End Function

        Private Function Insert() As Boolean
            Try
                Dim sql As String = SqlInsert
                sql = SetParameters(sql)
                sql = SetFieldValue(sql)
                Dim id As Long
                ' The new key is stored in @ID, so later Refresh, Edit and Delete target the
                ' inserted row. UpdateParameter ignores a missing @ID.
                id = ADONET.ExecuteInsertQuery(ConnectionString, sql, TableName)
                UpdateParameter("@ID", id)
                Insert = True
            Catch
                ADONET.ShowError()
                Exit Try
            End Try

        End Function

        Private Function Delete() As Boolean
            Try
                Dim sql As String = SqlDelete
                ' Only parameters are replaced; no field values appear in the delete text.
                sql = SetParameters(sql)
                ADONET.ExecuteQuery(ConnectionString, sql, False)
                Delete = True
            Catch
                ADONET.ShowError()
                Exit Try
            End Try
        End Function

        Public Function IsRecord() As Boolean
            IsRecord = _IsRecord
        End Function

        Private Function SetParameters(ByVal SqlString As String) As String
            Dim prm As SqlParameter
            ' Names match in any letter case; the SQL and the values put in keep theirs.
            For Each prm In cmd.Parameters
                ' Only a name followed by a space is replaced. With @ID of type Int and value 5,
                ' "WHERE ID = @ID " becomes "WHERE ID = 5 ", but "@ID)" or "@ID" at the end of the
                ' string is left untouched.
                SqlString = Replace(SqlString, prm.ParameterName + " ", ValueToSql(prm.SqlDbType, prm.Value) + " ", Compare:=CompareMethod.Text)
            Next
            Return SqlString
        End Function
        Private Sub UpdateParameter(ByVal Name As String, ByVal Value As Object)
            Try
                ParameterCollection(Name).Value = Value
            Catch
            End Try
        End Sub

        Private Function SetFieldValue(ByVal SqlString As String) As String
            Dim ctrl As idsControl
            ' As in SetParameters, field names match in any letter case.
            For Each ctrl In _controls
                If CType(ctrl, Control).Text.Trim = "" Then
                    ' Blank controls become the unquoted literal Null, so the column is written as
                    ' SQL NULL.
                    SqlString = Replace(SqlString, "@" + ctrl.DbFieldName + " ", "Null ", Compare:=CompareMethod.Text)
                Else
                    ' DbStringValue is inserted exactly as returned, so any quoting is left to the
                    ' control.
                    SqlString = Replace(SqlString, "@" + ctrl.DbFieldName + " ", ctrl.DbStringValue + " ", Compare:=CompareMethod.Text)
                End If
            Next
            Return SqlString
        End Function

        ''' <summary>
        ''' Turns a parameter value into SQL literal text according to its declared type.
        ''' </summary>
        Private Function ValueToSql(ByVal SqlType As SqlDbType, ByVal Value As Object) As String
            Select Case SqlType
                Case SqlDbType.DateTime
                    Return Formating.ToDBDate(Value)
                Case SqlDbType.Char, _
                    SqlDbType.NChar, _
                    SqlDbType.NText, _
                    SqlDbType.NVarChar, _
                    SqlDbType.Text, _
                    SqlDbType.VarChar
                    ' Single quotes are doubled, so it's becomes 'it''s'.
                    Return "'" + Value.ToString.Replace("'", "''") + "'"
                Case SqlDbType.Decimal, _
                    SqlDbType.Float, _
                    SqlDbType.Money, _
                    SqlDbType.Real, _
                    SqlDbType.SmallMoney

                    If IsNumeric(Value) Then
                        Return Formating.ToDBNumeric(Value)
                    Else
                        ' A value that is not numeric in the current culture has its periods
                        ' turned into commas first; for example, "3.5" is passed on as "3,5".
                        Return Formating.ToDBNumeric(Value.ToString.Replace(".", ","))
                    End If
            End Select
            ' Integer, Bit and other unlisted types are inserted unquoted, as their ToString text.
            Return Value.ToString
        End Function

        ''' <summary>
        ''' Blanks every control but leaves the mode and the record flag unchanged.
        ''' </summary>
        Public Sub FieldsClear()
            Dim Ctrl As idsControl
            For Each Ctrl In _controls
                Ctrl.Value = ""
            Next
        End Sub

    End Class
End Namespace
