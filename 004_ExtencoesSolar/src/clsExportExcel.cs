/*
 * Exports the visible columns of a WinForms DataGridView to an .xlsx file through Excel COM
 * interop. ExportExcel checks the registry via isInstalled and asks for a path. It then starts a
 * new Excel instance, writes headers in row 1 and cell values from row 2, deletes the columns it
 * skipped, saves, and releases the COM objects. Process IDs of EXCEL instances already running are
 * captured before Excel starts, so FinalizaExcel can kill only the instance this export created.
 * Messages go through Plexiglass, which dims the screen behind a modal dialog, and frmModalGlobal
 * keeps the last dialog so its result can be read afterwards.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Excel = Microsoft.Office.Interop.Excel;

namespace Extencoes_Solar
{
    public class clsExportExcel
    {
        /// <summary>
        /// Holds the last message box shown, so ExportExcel can read its DialogResult after
        /// Plexiglass returns.
        /// </summary>
        private Form frmModalGlobal;
        private SaveFileDialog saveFileDialog1;
        /// <summary>
        /// Snapshot of EXCEL process IDs taken just before the export creates its own Excel
        /// instance; FinalizaExcel reads it, so it must be set before that method runs.
        /// </summary>
        private int[] userExcelProcessIds;

        /// <summary>
        /// Each value maps to a COM ProgID key that isInstalled looks up under HKEY_CLASSES_ROOT.
        /// </summary>
        public enum MSApplications
        {
            WORD,
            ACCESS,
            EXCEL
        }
        public clsExportExcel()
        {
            frmModalGlobal = new System.Windows.Forms.Form();
            saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
        }

        /// <summary>
        /// Reports whether the application's ProgID key exists under HKEY_CLASSES_ROOT, returning a
        /// boxed bool that callers cast; the key is only tested for presence, never read.
        /// </summary>
        public object isInstalled(MSApplications App)
        {
            string registryName = null;
            switch (App)
            {
                case MSApplications.ACCESS:
                    registryName = "Access.Application";
                    break;
                case MSApplications.EXCEL:
                    registryName = "Excel.Application";
                    break;
                case MSApplications.WORD:
                    registryName = "Word.Application";
                    break;
            }
            Microsoft.Win32.RegistryKey rk = default(Microsoft.Win32.RegistryKey);
            rk = Microsoft.Win32.Registry.ClassesRoot;
            Microsoft.Win32.RegistryKey rkApp = default(Microsoft.Win32.RegistryKey);
            rkApp = rk.OpenSubKey(registryName);
            if (rkApp == null)
            {
                return false;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// Shows dialog modally over a borderless, 45% opaque black overlay that covers the whole
        /// screen containing the dialog's location. The overlay is the owner, so the dialog centers
        /// on it, and the using block disposes the overlay once the dialog closes. Any exception is
        /// swallowed and the result stays DialogResult.None.
        /// </summary>
        public System.Windows.Forms.DialogResult Plexiglass(Form dialog)
        {
            System.Windows.Forms.DialogResult result = default(System.Windows.Forms.DialogResult);

            try
            {
                using (Form fPlex = new Form())
                {
                    fPlex.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
                    fPlex.Bounds = Screen.FromPoint(dialog.Location).Bounds;
                    fPlex.StartPosition = FormStartPosition.Manual;
                    fPlex.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
                    fPlex.ShowInTaskbar = false;
                    fPlex.BackColor = System.Drawing.Color.Black;
                    fPlex.Opacity = 0.45d;
                    fPlex.TopMost = true;
                    fPlex.Show();
                    dialog.StartPosition = FormStartPosition.CenterParent;
                    result = dialog.ShowDialog(fPlex);
                }
            }
            catch (Exception ex)
            {
            }

            return result;
        }

        /// <summary>
        /// Returns false when Excel is missing or the save dialog yields no file name; every other
        /// path reaches the final return default, which is false for bool, so callers get false
        /// there as well.
        /// </summary>
        public bool ExportExcel(DataGridView ElGrid)
        {
            if ((bool)isInstalled(clsExportExcel.MSApplications.EXCEL) != true)
            {
                Wait.BLL.Wait.Show("Aguarde !!!");
                frmModalGlobal = new global::Solar.Core.MetroMessageBox("Aviso MS Excel! .", "Parece que Excel não está instalado nesta máquina. Esta operação requer MS Excel para ser instalado nesta máquina.", 3, 0, "", "", false, false, "");
                Plexiglass(frmModalGlobal);

                return false;

            }
            saveFileDialog1.InitialDirectory = "0";
            saveFileDialog1.Filter = "Arquivo Excel|*.xlsx";
            saveFileDialog1.Title = "Salvar Como Arquivo do Excel";
            saveFileDialog1.ShowDialog();
            // A cancelled dialog leaves FileName empty, which ends the export before Excel is
            // started.
            if (saveFileDialog1.FileName.Equals(""))
            {
                return false;
            }
            Wait.BLL.Wait.Close();
            short Linha;
            short Coluna;
            short i;
            short ColIdx;
            short ColStart;
            string ColDelete = "";
            string ColLoc = "";
            try
            {
                try
                {
                    // Taken before new Excel.Application, so the process that call starts is not
                    // in the list and is the one FinalizaExcel later kills.
                    userExcelProcessIds = Array.ConvertAll(System.Diagnostics.Process.GetProcessesByName("EXCEL"), p => p.Id);
                    // Create an instance of Excel and add a workbook
                    Excel.Application xlApp = new Excel.Application();
                    Excel.Workbook xlWorkBook = xlApp.Workbooks.Add();
                    Excel.Worksheet xlWorkSheet = (Excel.Worksheet)xlWorkBook.Worksheets.Add();
                    // Get the Size of the Matrix to export
                    Linha = Convert.ToInt16(ElGrid.RowCount);
                    // Coluna is the last column index, so the loops below use <= to include it.
                    // Convert.ToInt16 throws OverflowException above 32767, which the catch below
                    // turns into an error message.
                    Coluna = Convert.ToInt16(ElGrid.Columns.Count - 1);
                    Wait.BLL.Wait.Close();
                    Wait.BLL.Wait.Show("Por favor, aguarde... Estamos verificando as colunas dos registros!");

                    // clear up any existing data from the active worksheet
                    Excel.Worksheet wksh = xlWorkSheet;
                    // Clears the new sheet so writes start from an empty grid.
                    wksh.Cells.Select();
                    wksh.Cells.Delete();

                    // Column Header Names
                    for (ColStart = 0; ColStart <= Coluna; ColStart++)
                    {
                        // Pauses 200 ms per column, so a 10-column grid spends 2 seconds here.
                        System.Threading.Thread.Sleep(200);

                        // Hidden columns and ones headed "#" get no header; their 1-based Excel
                        // index is appended to ColDelete instead, e.g. hidden grid columns 0 and 2
                        // give "1,3,".
                        if (ElGrid.Columns[ColStart].Visible == true && ElGrid.Columns[ColStart].HeaderText.CompareTo("#") != 0)
                        {
                            wksh.Cells[1, ColStart + 1].Value = ElGrid.Columns[ColStart].HeaderText;
                        }
                        else
                        {
                            ColDelete = ColDelete + (ColStart + 1) + ",";
                        }

                    }

                    // Go to next cell
                    System.Threading.Thread.Sleep(1000);
                    Wait.BLL.Wait.Close();
                    Wait.BLL.Wait.Show("Por favor, aguarde... Estamos verificando linha por linha da lista de registros!");
                    for (i = 0; i <= (Linha - 1); i++)
                    {
                        for (ColIdx = 0; ColIdx <= Coluna; ColIdx++)
                        {
                            try
                            {
                                if (ElGrid.Columns[ColIdx].Visible == true && ElGrid.Columns[ColIdx].HeaderText.CompareTo("#") != 0)
                                {
                                    // Row 1 holds headers, so grid row i goes to Excel row i+2 and
                                    // grid column ColIdx to Excel column ColIdx+1; a cell that
                                    // fails to copy is left blank and the loop continues.
                                    wksh.Cells[(i + 2), (ColIdx + 1)].Value = ElGrid.Rows[i].Cells[ColIdx].Value;
                                }
                            }
                            catch (Exception ex) { }
                        }
                    }
                    xlWorkSheet.Rows["1:1"].Font.FontStyle = "Bold";
                    xlWorkSheet.Rows["1:1"].Font.Size = 12;
                    xlWorkSheet.Rows["1:1"].HorizontalAlignment = 3;
                    xlWorkSheet.Cells.Columns.AutoFit() ;
                    wksh.Cells.Select();
                    wksh.Cells.EntireColumn.AutoFit();
                    wksh.Cells[1, 1].Select();

                    // Sorting the colunms to delete
                    if (ColDelete.Length > 0) ColDelete = ColDelete.Substring(0, ColDelete.Length - 1);
                    // Trimming the trailing comma and then splitting turns "1,3," into ["1","3"].
                    string[] ColTemp = ColDelete.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
                    // ColDelete was built in ascending order, so reversing deletes the rightmost
                    // column first and keeps the remaining indexes valid: with ["3","1"], column 3
                    // goes before column 1, whereas deleting 1 first would shift the old column 3
                    // to 2.
                    Array.Reverse(ColTemp);
                    Int32 a = 0;
                    xlApp.ScreenUpdating = false;
                    foreach (var str in ColTemp)
                    {

                        a = Convert.ToInt32(str);
                        wksh.Columns[a].Delete();
                    }
                    wksh = null;
                    xlApp.ScreenUpdating = true;
                    // Suppresses Excel prompts, such as the overwrite confirmation when SaveAs
                    // targets an existing file.
                    xlApp.DisplayAlerts = false;
                    // save the application
                    xlWorkSheet.SaveAs(saveFileDialog1.FileName);
                    // Close and the Excel
                    xlWorkBook.Close();
                    xlApp.Quit();

                    // Drops this program's COM references to the application, workbook and sheet
                    // after Quit.
                    releaseObject(xlApp);
                    releaseObject(xlWorkBook);
                    releaseObject(xlWorkSheet);
                    // Kills only the EXCEL processes that were not running before the export,
                    // leaving instances the user opened independently.
                    FinalizaExcel();

                    Wait.BLL.Wait.Close();
                    frmModalGlobal = new global::Solar.Core.MetroMessageBox("Sucesso!", "Os dados foram exportados com êxito para o arquivo do excel." + Constants.vbCrLf + "Gostaria de abrir o arquivo: " + saveFileDialog1.FileName.ToString(), 5, 0, "", "", false, false, "");
                    // Shows the message box over the dimmed screen; its DialogResult is read
                    // afterwards.
                    Plexiglass(frmModalGlobal);

                    // Read from the form rather than from Plexiglass's return value; Yes opens the
                    // saved file with its default handler.
                    var res = frmModalGlobal.DialogResult;

                    switch (res)
                    {
                        case DialogResult.Yes:
                            System.Diagnostics.Process.Start(saveFileDialog1.FileName);
                            break;
                        default:
                            break;

                    }
                }
                catch (Exception ex)
                {
                    // Any failure in the export, including the short overflow above, ends here and
                    // shows the exception message.
                    Wait.BLL.Wait.Close();
                    frmModalGlobal = new global::Solar.Core.MetroMessageBox("Erro ao Exportar!", "Aconteceu um erro: " + ex.Message, 2, 0, "", "", false, false, "");
                    Plexiglass(frmModalGlobal);

                }

            }
            finally
            {
                // Closes the wait indicator on every exit, including after an error.
                Wait.BLL.Wait.Close();

            }

            return default;
        }

        /// <summary>
        /// Release failures are caught and ignored, so one bad reference does not abort the cleanup
        /// sequence.
        /// </summary>
        private void releaseObject(object obj)
        {
            try
            {
                System.Runtime.InteropServices.Marshal.ReleaseComObject(obj);
                obj = null;
            }
            catch (Exception ex)
            {
                obj = null;
            }
        }
        /// <summary>
        /// Converts a 1-based column number to Excel letters. Up to 26 it adds 64 to reach 'A'..'Z'
        /// (1 gives A). Above 26 the first letter comes from (n-1)/26 and the second from (n-1)%26:
        /// for 28, 27/26 truncates to 1, giving A, and 27%26 is 1, giving B, so AB.
        /// </summary>
        public string ColumnLetter(int ColumnNumber)
        {
            if (ColumnNumber > 26)
            {
                return Strings.Chr(Convert.ToInt32(Conversion.Int((double)(ColumnNumber - 1) / 26 + 64))).ToString() + Strings.Chr(((ColumnNumber - 1) % 26) + 65).ToString();
            }
            else
            {
                return Strings.Chr(ColumnNumber + 64).ToString();
            }
        }

        /// <summary>
        /// Compares the current EXCEL processes with userExcelProcessIds by ID; it needs that
        /// snapshot set by ExportExcel first, since Array.IndexOf throws on a null array.
        /// </summary>
        private void FinalizaExcel()
        {
            System.Diagnostics.Process[] excelProc = System.Diagnostics.Process.GetProcessesByName("EXCEL");
            foreach (System.Diagnostics.Process process in excelProc)
            {
                if (Array.IndexOf(userExcelProcessIds, process.Id) < 0)
                    process.Kill();
            }
        }
    }
}
