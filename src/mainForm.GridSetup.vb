' Builds the parameter table and the grid that displays it, then filters which grid rows are
' shown. InitdataGridTable reads a definition XML from the language folder and copies values from
' an embedded resource into it, row by row and by index, to form m_dataTable. InitGridData must
' run after that: it creates one grid row per table row at the same index, fills
' m_AbbrNameHashtable and m_AdressHashtable, sets the ROW_ indices, runs the startup recalculation
' calls and attaches the grid's event handlers. SelectGridData later shows or hides rows by block
' prefix or by a "U" colour filter. m_PXRMode selects the file set and the name columns
' throughout.
Imports System.IO
Partial Public Class mainForm
  Inherits System.Windows.Forms.Form
#Region " Windows Form デザイナで生成されたコード "

#End Region

  ''' <summary>
  ''' Rows are paired by position: definition row i receives the fields of resource row i. Both
  ''' sources must therefore list parameters in the same order, and the resource needs at least as
  ''' many rows, or the index access throws and is caught below.
  ''' </summary>
  Private Sub InitdataGridTable(ByVal mLanguages As String)
    Dim mFileName
    Dim DsXml As New DataSet
    Dim ParamTb As DataTable
    Dim DataValuesDs As DataSet = New DataSet
    Dim DataValuesTb As DataTable
    Dim f13Addr As Integer

    Try
      '编辑Table定义文件（XML文件，parameterData.xml）。 
      '由于此文件同时用于计算机软件和应用程序，此文件编辑请保持原有格式。

      '计算机接口的地址长度为5字节（包含ParameterDataT、ParameterDataR），阀侧短距离通讯的地址为3字节，
      '这个XML定义的长度为5字节。
      '地址长度为5字节，是算计算机接口 地址先4字节，第4字节为 00：计算机侧接、01：表侧接口。

      If m_PXRMode = False Then
        ' Both variants are looked up in the folder passed in as mLanguages; only the file name
        ' depends on the mode.
        mFileName = Path.Combine(mLanguages, "ParameterData.XML")
      Else
        mFileName = Path.Combine(mLanguages, "ParameterData_PXR.XML")
      End If
      ' If the file is missing, End terminates the whole application after the message, not just
      ' this method.
      If System.IO.File.Exists(mFileName) Then
        ' InferSchema builds columns from the XML elements themselves, so names used later such as
        ' AbbrName, Name, dP and AttrString must appear in the file; only the first table is used.
        DsXml.ReadXml(mFileName, XmlReadMode.InferSchema)
        ParamTb = DsXml.Tables(0)
      Else
        MsgBox("The XML configuration file does not exist.", MsgBoxStyle.Critical, "PXF Loader")
        End
      End If
      Dim Readdata As StringReader
      If m_PXRMode = False Then
        Readdata = New StringReader(My.Resources.Data)
      Else
        Readdata = New StringReader(My.Resources.Data_PXR)
      End If
      DataValuesDs.ReadXml(Readdata, XmlReadMode.InferSchema)
      DataValuesTb = DataValuesDs.Tables(0)
      ' m_dataTable and ParamTb are the same object, both Tables(0) of DsXml, so the columns added
      ' below also appear on ParamTb.
      m_dataTable = DsXml.Tables(0)

      ' DispName exists only in PXR mode, so any code reading it must check m_PXRMode first, as
      ' InitGridData does; InpMin, InpMax and InitValue are created here but not filled by the
      ' loop.
      With m_dataTable.Columns
        If m_PXRMode Then
          .Add("DispName", GetType(String))
        End If
        .Add("Value", GetType(Double))
        .Add("Unit", GetType(String))
        .Add("Range", GetType(String))
        .Add("PCValue", GetType(Long))
        .Add("Block", GetType(String))
        .Add("Adress", GetType(Long))
        .Add("FloatPoint", GetType(String))
        .Add("Min", GetType(Long))
        .Add("Max", GetType(Long))
        .Add("InpMin", GetType(Double))
        .Add("InpMax", GetType(Double))
        .Add("MinMax", GetType(String))
        .Add("Formula", GetType(Short))
        .Add("dP", GetType(String))
        .Add("dPBit", GetType(Short))
        .Add("ReadOnly", GetType(Short))
        .Add("Recalculation", GetType(Short))
        .Add("InitValue", GetType(String))
        .Add("No", GetType(String))

      End With
      Dim i As Integer
      Dim rowdat As DataRow
      For i = 0 To m_dataTable.Rows.Count - 1
        rowdat = m_dataTable.Rows(i)
        If m_PXRMode Then
          ' Because ParamTb is this same table, this line must run before the next one: it saves
          ' the definition's AbbrName as the display name before AbbrName is overwritten with the
          ' resource's value.
          rowdat.Item("DispName") = ParamTb.Rows(i).Item("AbbrName")
          rowdat.Item("AbbrName") = DataValuesTb.Rows(i).Item("AbbrName")
        ElseIf Not IsDBNull(DataValuesTb.Rows(i).Item("FWVer")) AndAlso String.Compare(CStr(DataValuesTb.Rows(i).Item("FWVer")), "F13 ", StringComparison.InvariantCultureIgnoreCase) < 0 Then
          f13Addr = CInt(DataValuesTb.Rows(i).Item("Adress"))
          F13AddrListPXF.Add(f13Addr)
        End If
        ' The typed columns convert the resource's text values on assignment, so a value that
        ' cannot convert, such as non-numeric text in Adress, throws and ends the loop through the
        ' Catch.
        rowdat.Item("Value") = DataValuesTb.Rows(i).Item("Value")
        rowdat.Item("Unit") = DataValuesTb.Rows(i).Item("Unit")
        ' Range starts empty for every row.
        rowdat.Item("Range") = ""
        rowdat.Item("PCValue") = DataValuesTb.Rows(i).Item("PCValue")
        rowdat.Item("Block") = DataValuesTb.Rows(i).Item("Block")
        rowdat.Item("Adress") = DataValuesTb.Rows(i).Item("Adress")
        rowdat.Item("FloatPoint") = DataValuesTb.Rows(i).Item("FloatPoint")
        rowdat.Item("Min") = DataValuesTb.Rows(i).Item("Min")
        rowdat.Item("Max") = DataValuesTb.Rows(i).Item("Max")
        rowdat.Item("MinMax") = DataValuesTb.Rows(i).Item("MinMax")
        rowdat.Item("Formula") = DataValuesTb.Rows(i).Item("Formula")
        rowdat.Item("Recalculation") = DataValuesTb.Rows(i).Item("Recalculation")
        rowdat.Item("dP") = DataValuesTb.Rows(i).Item("dP")
        rowdat.Item("dPBit") = DataValuesTb.Rows(i).Item("dPBit")
        rowdat.Item("ReadOnly") = DataValuesTb.Rows(i).Item("ReadOnly")
        rowdat.Item("No") = DataValuesTb.Rows(i).Item("No")
      Next
      ' The list is sorted once, after all adds, so it ends up ascending with any duplicates kept.
      If Not m_PXRMode Then
        F13AddrListPXF.Sort()
      End If
    Catch ex As Exception
      ' A failure leaves m_dataTable holding whatever was built so far; the error goes to
      ' MessageOutPut at fatal level and the method returns normally.
      MessageOutPut(ex.Message, MsgLvl.err_fatal)
    End Try
  End Sub

  ''' <summary>
  ''' Runs at startup, after InitdataGridTable. Grid row n always shows m_dataTable row n, and other
  ''' methods, including SelectGridData, rely on that shared index.
  ''' </summary>
  Private Sub InitGridData()
    '起動時に呼ばれる。データを読み込みさせる事。
    Dim tmp As String = ""
    Try
      Dim row As Integer
      Dim newCellC As DataGridViewCheckBoxCell
      Dim strAttr As String
      Dim row_attr As String()
      DataGridView1.AllowUserToOrderColumns = True

      DataGridView1.Font = m_newFont
      DataGridView1.RowTemplate.MinimumHeight = 28

      '表头
      With DataGridView1.Columns
        .Add("Mask", "Mask")
        .Add("AbbrName", "AbbrName")
        .Add("Name", "Name")
        .Add("Value", "Value")
        .Add("Unit", "Unit")
        .Add("Range", "Range")
      End With
      ' gridColumnWidth entries 0 to 5 follow the column order added above.
      With DataGridView1.Columns.Item("Mask")
        .Width = gridColumnWidth(0)
        .HeaderText = GetXMLItem("gridMaskName", tmp)
        .ToolTipText = tmp
        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        .SortMode = DataGridViewColumnSortMode.NotSortable
        .DefaultCellStyle.WrapMode = DataGridViewTriState.True
        .DefaultCellStyle.BackColor = m_BKColor(0)
      End With
      With DataGridView1.Columns.Item("AbbrName")
        .Width = gridColumnWidth(1)
        .HeaderText = GetXMLItem("gridAbbrName", tmp)
        .ToolTipText = tmp
        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        .SortMode = DataGridViewColumnSortMode.NotSortable
        .DefaultCellStyle.WrapMode = DataGridViewTriState.True
        .DefaultCellStyle.BackColor = m_BKColor(0)
        .ReadOnly = True
      End With
      With DataGridView1.Columns.Item("Name")
        .Width = gridColumnWidth(2)
        .HeaderText = GetXMLItem("gridParaName", tmp)
        .ToolTipText = tmp
        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        .ReadOnly = True
        .SortMode = DataGridViewColumnSortMode.NotSortable
        .DefaultCellStyle.WrapMode = DataGridViewTriState.True
        .DefaultCellStyle.BackColor = m_BKColor(0)
      End With
      With DataGridView1.Columns.Item("Value")
        .Width = gridColumnWidth(3)
        .HeaderText = GetXMLItem("gridValueName", tmp)
        .ToolTipText = tmp
        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        .SortMode = DataGridViewColumnSortMode.NotSortable
        .DefaultCellStyle.WrapMode = DataGridViewTriState.True
      End With
      With DataGridView1.Columns.Item("Unit")
        .Width = gridColumnWidth(4)
        .HeaderText = GetXMLItem("gridUnitName", tmp)
        .ToolTipText = tmp
        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        .SortMode = DataGridViewColumnSortMode.NotSortable
        .ReadOnly = True
        .DefaultCellStyle.WrapMode = DataGridViewTriState.False
        .DefaultCellStyle.BackColor = m_BKColor(0)
      End With
      With DataGridView1.Columns.Item("Range")
        .Width = gridColumnWidth(5)
        .HeaderText = GetXMLItem("gridRangeName", tmp)
        .ToolTipText = tmp
        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        .SortMode = DataGridViewColumnSortMode.NotSortable
        .ReadOnly = True
        .DefaultCellStyle.WrapMode = DataGridViewTriState.True
        .DefaultCellStyle.BackColor = m_BKColor(0)
      End With
      ' The row count is set first so that every cell exists before cells are replaced or read by
      ' index below.
      DataGridView1.RowCount = m_dataTable.Rows.Count
      For row = 0 To m_dataTable.Rows.Count - 1
        With DataGridView1
          ' Rows whose dP is "-" keep the default text cell, made read-only; every other row gets
          ' a checkbox in Mask.
          If Not m_dataTable.Rows(row).Item("dP").Equals("-") Then
            newCellC = New DataGridViewCheckBoxCell
            .Item("Mask", row) = newCellC
          Else
            .Item("Mask", row).ReadOnly = True
          End If
          If Not m_PXRMode Then
            .Item("AbbrName", row).Value = m_dataTable.Rows(row).Item("AbbrName")
          Else
            .Item("AbbrName", row).Value = m_dataTable.Rows(row).Item("DispName")
          End If
          .Item("Name", row).Value = m_dataTable.Rows(row).Item("Name")
          '計算式の中にアドレス項目が記述されている物は、hashtableに登録する。
          '計算する時にはその値を排除して計算する。
          'その値が変化しても、計算結果をいじらない。但し、計算式が優先
          '計算式に関与している物は、Mask項目に何らかのマークをつける
          Dim mNoValue As Boolean
          ' A row with ReadOnly = 1, Adress 99999 or PCValue 999999 has no editable value and
          ' shows a read-only "-".
          mNoValue = (m_dataTable.Rows(row).Item("ReadOnly") = 1 _
                   Or m_dataTable.Rows(row).Item("Adress") = 99999L _
                   Or m_dataTable.Rows(row).Item("PCValue") = 999999L)

          If mNoValue Then
            .Item("Value", row).Value = "-"
            .Item("Value", row).Style.ForeColor = m_CharColor(0)
            .Item("Value", row).Style.BackColor = m_BKColor(0)
            .Item("Value", row).ReadOnly = True
          ElseIf Not m_dataTable.Rows(row).Item("AttrString").ToString.Equals("") Then
            If m_dataTable.Rows(row).Item("PCValue") = 999999L Then
              '更新フラグのセルは使用しない様無効設定人する
              .Item("Value", row).Value = "-"
              .Item("Value", row).Style.ForeColor = m_CharColor(0)
              .Item("Value", row).ReadOnly = True
            Else
              strAttr = m_dataTable.Rows(row).Item("AttrString").ToString
              ' AttrString is comma-separated. A first field of "btn" makes a button cell; "*"
              ' borrows another row's list; anything else makes the fields themselves the combo
              ' items. For example, "Off,On" gives the items Off and On, so PCValue 1 selects
              ' "On".
              row_attr = strAttr.Split(","c)
              If row_attr(0).Equals("btn") Then
                'button属性なら、Button属性のCellを作る
                Dim newCellBtn As New DataGridViewButtonCell
                '位置調整は大変そうだけど表示はかっこいいよ
                ' Mono's button cell refuses Popup; it keeps its standard look there.
                If Type.GetType("Mono.Runtime") Is Nothing Then
                  newCellBtn.FlatStyle = FlatStyle.Popup
                End If
                'XMLデフォルトイメージへのLink番号を保持 g_btnXMLTb2
                newCellBtn.Tag = row_attr(1)
                ''Value列へButtonをセットする
                .Item("Value", row) = newCellBtn
                'Value列に今の値を入れる
                '縮小フラグの場合表示する名前は縮小状態時のNO デフォルト画像は0番
                .Item("Value", row).Value = getXMLComboItem(CInt(row_attr(1)), m_dataTable.Rows(row).Item("PCValue"))
              Else
                'Info_data属性なら、Info_data属性のCellを作る
                Dim newCell As New DataGridViewComboBoxCell
                newCell.DisplayStyleForCurrentCellOnly = True
                newCell.DropDownWidth = 300
                Dim objHashPCValue As Long
                If row_attr(0).Equals("*") Then
                  ' "*,X" resolves X through m_AbbrNameHashtable, which is filled row by row at
                  ' the end of this loop, so X must be an earlier row. For a later or unknown
                  ' name, Item returns Nothing, which converts to 0, and row 0's AttrString is
                  ' used.
                  objHashPCValue = CType(m_AbbrNameHashtable.Item(row_attr(1)), Long)
                  strAttr = m_dataTable.Rows(CInt(objHashPCValue)).Item("AttrString").ToString
                  row_attr = strAttr.Split(","c)
                End If
                Dim RowMax As Integer = row_attr.Length
                ' The string array is passed as Object() because AddRange takes objects.
                newCell.Items.AddRange(CType(row_attr, Object()))
                '二次元配列より該当Listの項目を抽出だが、配列から直接ではAddされない(Type違い)
                .Item("Value", row) = newCell
                'Tableの値を今の値roption_attr(1)=に置き換える
                objHashPCValue = CInt(m_dataTable.Rows(row).Item("PCValue"))
                ' A PCValue beyond the list falls back to the first item; for example, PCValue 5
                ' with "Off,On" shows "Off".
                If objHashPCValue < RowMax Then
                  .Item("Value", row).Value = newCell.Items.Item(CInt(objHashPCValue))
                Else
                  .Item("Value", row).Value = newCell.Items.Item(0)
                End If
              End If
            End If
          Else
            ' Rows with no attribute string show the table's Value as is.
            .Item("Value", row).Value = m_dataTable.Rows(row).Item("Value")
            '数値や「-」表示として表示する
          End If

          Dim rowdat As DataRow
          rowdat = m_dataTable.Rows(row)
          'アドレス情報が同一の物は先勝ちで残す（現在、ディスプレー関係の互換処理のため）
          ' .Item("Adress") = 99999（存在しない）は、表示優先だから問題なしとする
          Dim addr As Long
          addr = CType(rowdat.Item("Adress"), Long)
          Try
            ' A duplicate AbbrName makes Hashtable.Add throw. The inner Try reports it, the
            ' earlier row stays mapped, and the loop continues.
            m_AbbrNameHashtable.Add(rowdat.Item("AbbrName"), row)
          Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
          End Try
          ' Address 99999 is excluded from both the address map and the bounds.
          If addr <> 99999 Then
            ' A repeated address keeps its first row, as the note above says.
            If Not m_AdressHashtable.ContainsKey(addr) Then m_AdressHashtable.Add(addr, row)
            If addr < m_minAdress Then
              m_minAdress = addr
            End If
            ' m_sendminAdress only tracks addresses above 40000. All three bounds only move from
            ' whatever values they hold on entry, since nothing here resets them.
            If addr < m_sendminAdress And addr > 40000 Then
              m_sendminAdress = addr
            End If
            If addr > m_maxAdress Then
              m_maxAdress = addr
            End If
          End If
          rowdat = Nothing
        End With

      Next
      '以下 row毎の定数を準備
      ROW_PVT = CInt(m_AbbrNameHashtable.Item("PVt"))
      ' Each ROW_ value is a row index found by AbbrName; a name missing from the table yields
      ' Nothing, which CInt turns into row 0.
      ROW_PVF = CInt(m_AbbrNameHashtable.Item("PVF"))
      ROW_PVB = CInt(m_AbbrNameHashtable.Item("PVb"))
      ROW_PVD = CInt(m_AbbrNameHashtable.Item("PVd"))
      ROW_PVU = CInt(m_AbbrNameHashtable.Item("PVU"))
      ROW_SVL = CInt(m_AbbrNameHashtable.Item("SVL"))
      ROW_SVH = CInt(m_AbbrNameHashtable.Item("SVH"))

      ROW_A1TP = CInt(m_AbbrNameHashtable.Item("A1tP"))
      ROW_A2TP = CInt(m_AbbrNameHashtable.Item("A2tP"))
      ROW_A3TP = CInt(m_AbbrNameHashtable.Item("A3tP"))
      ROW_A4TP = CInt(m_AbbrNameHashtable.Item("A4tP"))
      ROW_A5TP = CInt(m_AbbrNameHashtable.Item("A5tP"))
      ROW_A6TP = CInt(m_AbbrNameHashtable.Item("A6tP"))
      If m_PXRMode Then
        ROW_P = CInt(m_AbbrNameHashtable.Item("P"))
        ROW_CTRL = CInt(m_AbbrNameHashtable.Item("CtRL"))
      Else
        ROW_TC1 = CInt(m_AbbrNameHashtable.Item("tC1"))
        ROW_TC2 = CInt(m_AbbrNameHashtable.Item("tC2"))
        ROW_TCUS = CInt(m_AbbrNameHashtable.Item("tCUS"))
      End If

      '以下 起動時初期設定
      PvTPvUChange(1) 'initialize
      ' These calls run only once every cell exists and the ROW_ indices are set, since they
      ' receive or use those indices.
      PvTPvUChange(2) 'initialize
      SetAlarmATP()
      setTCByTCUS(ROW_TCUS)
      setMinMaxBySvLSvh(False)
      Recalculation(1)
      setMask()
      ReBGColor(0) '背景色再設定。項目の追加や削除が起きた場合も同じ動作
      SetGridInitValue()
      GridValueCompare()
      'DataGridView1の幅再計算（全体で）
      Dim sumPiexl As Integer = 0
      Dim i_row As Integer
      For i_row = 0 To gridColumnWidth.Length - 1
        sumPiexl += gridColumnWidth(i_row)
      Next
      ' The leftover width is the grid width minus the row headers and all column widths; for
      ' example, 900 − 40 − 700 = 160.
      dataSplitterDistance2 = DataGridView1.Width - DataGridView1.RowHeadersWidth - sumPiexl

      ' Handlers are attached only after the grid is filled and initialised, so none of the setup
      ' above runs through them.
      AddHandler DataGridView1.CellValidating, AddressOf DataGridView1_CellValidating
      AddHandler DataGridView1.CellContentClick, AddressOf DataGridView1_CellContentClick
      AddHandler DataGridView1.RowPostPaint, AddressOf DataGridView1_RowPostPaint
      '行移動処理
      AddHandler DataGridView1.RowEnter, AddressOf dataGridView1_RowEnter
      AddHandler DataGridView1.Resize, AddressOf DataGridView1_Resize
      AddHandler DataGridView1.GotFocus, AddressOf DataGridView1_GotFocus
      'MouseなどでCellを直接指示
      AddHandler DataGridView1.CurrentCellDirtyStateChanged, AddressOf DataGridView1_CurrentCellDirtyStateChanged
      ' Column 3 is Value on row 0; an empty table makes this throw, which is reported through the
      ' Catch.
      DataGridView1.CurrentCell = DataGridView1(3, 0)
      Me.ActiveControl = DataGridView1
    Catch ex As Exception
      MessageOutPut(ex.Message, MsgLvl.err_fatal)
    End Try
  End Sub

  ''' <summary>
  ''' Shows only the rows matching mBlock. "U0" selects the check fore colour, "U1" the error fore
  ''' colour, "U3" Name cells with the second background colour, and any other "U" code either fore
  ''' colour; every other code is matched as a Block prefix.
  ''' </summary>
  Private Sub SelectGridData(ByVal mBlock As String)

    '選択されたGrid情報を元にDataを設定する。
    Try
      Dim mLen As Integer = mBlock.Length
      Dim i As Integer
      Dim p_color As Integer
      Dim rcd As Boolean
      Dim selectFlg As Boolean = False
      Dim selectFstIndex As Boolean = False
      Dim selectLine As Integer = 0
      ' An empty mBlock makes Substring throw, which ends in the Catch with no rows changed.
      If mBlock.Substring(0, 1).Equals("U") Then
        '説明書一覧
        If mBlock.Equals("U0") Then
          p_color = 1
        ElseIf mBlock.Equals("U1") Then
          p_color = 2
        ElseIf mBlock.Equals("U3") Then
          p_color = 3
        Else
          p_color = 4
        End If
        For i = 0 To m_dataTable.Rows.Count - 1
          rcd = False
          With DataGridView1.Rows(i).Cells
            Select Case p_color
              Case 1
                If .Item("Value").Style.ForeColor = m_CharColor(CharColor.CharColorCheck) Then
                  rcd = True
                Else
                  rcd = False
                End If
              Case 2
                If .Item("Value").Style.ForeColor = m_CharColor(CharColor.CharColorError) Then
                  rcd = True
                Else
                  rcd = False
                End If
              Case 3
                If .Item("Name").Style.BackColor() = m_BKColor(1) Then
                  rcd = True
                Else
                  rcd = False
                End If
              Case Else
                If .Item("Value").Style.ForeColor = m_CharColor(CharColor.CharColorCheck) Then
                  rcd = True
                End If
                If .Item("Value").Style.ForeColor = m_CharColor(CharColor.CharColorError) Then
                  rcd = True
                End If
            End Select
          End With
          ' DataGridRowVisible has the last word on each row, whichever filter chose it.
          rcd = DataGridRowVisible(i, rcd)
          ' Only the first visible row is remembered so that the current cell can be moved there
          ' afterwards.
          DataGridView1.Rows(i).Visible = rcd
          If Not selectFstIndex And rcd Then
            selectLine = i
            selectFstIndex = True
          End If
        Next
      Else
        For i = 0 To m_dataTable.Rows.Count - 1
          With m_dataTable.Rows(i)
            Dim dataLen As Integer
            Dim dataBlock As String
            dataLen = .Item("Block").length

            ' A Block matches when it starts with mBlock: "A1" matches "A1" and "A12", but not
            ' "A", which is shorter, or "B1".
            If mLen <= dataLen Then
              dataBlock = .Item("Block").Substring(0, mLen)
              If dataBlock = mBlock Then
                rcd = True
              Else
                rcd = False
              End If
            Else
              rcd = False
            End If
          End With

          rcd = DataGridRowVisible(i, rcd)
          DataGridView1.Rows(i).Visible = rcd
          If Not selectFstIndex And rcd Then
            selectLine = i
            selectFstIndex = True
          End If
        Next
      End If
      ' If no row stays visible, the current cell is left alone and RichTextBox1 is cleared
      ' instead.
      If selectFstIndex Then
        If DataGridView1.RowCount > 0 Then
          DataGridView1.Rows(selectLine).Cells("Value").Selected = True
          DataGridView1.CurrentCell = DataGridView1(3, selectLine)
        Else
          RichTextBox1.Text = ""
        End If
      Else
        RichTextBox1.Text = ""
      End If
    Catch Ex As Exception
      MessageOutPut(Ex.Message, MsgLvl.err_fatal)
    End Try
  End Sub

End Class
