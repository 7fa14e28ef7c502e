Imports Lanlerix.Controls

''' <summary>
''' A short example: a window with Lanlerix's main controls filled with data.
''' </summary>
Module Program
    <STAThread>
    Sub Main()
        Application.EnableVisualStyles()

        ' One table gives the grid both its columns and its rows.
        Dim firmy As New DataTable
        firmy.Columns.Add("id", GetType(Integer))
        firmy.Columns.Add("Nazwa", GetType(String))
        firmy.Columns.Add("Miasto", GetType(String))
        firmy.Columns.Add("Obrót", GetType(Decimal))
        firmy.Rows.Add(1, "Alfa sp. z o.o.", "Kraków", 125000.5D)
        firmy.Rows.Add(2, "Beta S.A.", "Warszawa", 98000D)
        firmy.Rows.Add(3, "Gamma s.c.", "Gdańsk", 112000D)

        Dim form As New Form With {.Text = "Lanlerix - przykład", .ClientSize = New Size(760, 420)}

        Dim list As New XPanelList With {.Dock = DockStyle.Left, .Width = 200}
        ' Each command gets two strings; the CommandClick handler at the end receives a name for
        ' the clicked one.
        Dim commands As New XPanelCommand With {.CaptionText = "Polecenia"}
        commands.Commands.Add("Dodaj firmę", "dodaj")
        commands.Commands.Add("Drukuj", "drukuj")
        list.Controls.Add(commands)

        Dim panel As New dsPanel With {.Caption = "Firma", .Dock = DockStyle.Top, .Height = 110, .FillBackground = True, .DrawBorder = True}
        Dim nazwa As New dsTextBox With {.EditMode = True, .Required = True, .Location = New Point(12, 30), .Width = 250, .Text = "Alfa sp. z o.o."}
        ' DropDownList allows only listed values, so SetData must fill the list before index 0,
        ' Kraków, can be selected.
        Dim miasto As New dsComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(12, 60), .Width = 250}
        miasto.SetData(New String() {"Kraków", "Warszawa", "Gdańsk"})
        miasto.SelectedIndex = 0
        ' Spells 125000.5 in Polish words, the same amount as the first row's turnover.
        Dim slownie As New Label With {.Location = New Point(280, 33), .Width = 260, .Height = 60, .Text = New Lanlerix.Common.KwotySlownie().Slownie(125000.5D)}
        panel.Controls.AddRange(New Control() {nazwa, miasto, slownie})

        ' ColumnsFromDT builds the columns from firmy before Fill puts its rows in.
        Dim grid As New dsGrid With {.Dock = DockStyle.Fill, .SortOrder = SortOrder.Ascending}
        grid.ColumnsFromDT(firmy)
        grid.Fill(firmy)

        ' Docking is laid out from the last control added backwards: the list takes the left edge
        ' first, the panel the top of what remains, and the grid, added first, fills the rest.
        form.Controls.Add(grid)
        form.Controls.Add(panel)
        form.Controls.Add(list)
        AddHandler commands.CommandClick, Sub(name As String, ByRef cancel As Boolean) MsgBox("Polecenie: " & name)
        Application.Run(form)
    End Sub
End Module
