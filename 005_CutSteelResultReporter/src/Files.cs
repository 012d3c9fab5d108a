using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using jalviRen;

namespace CutSteelResultReporter;

internal static class Files
{

    /// <summary>
    /// ให้เลือกไฟล์ โดยเริ่มจาก path ที่เก็บไว้ในรีจิสทรี
    /// คืน path ของไฟล์แรกที่เลือก
    /// ถ้าไม่ได้เลือกไฟล์จะคืน null
    /// </summary>
    public static string? OpenFile(string path, string kname, string prompt = "", string value = "",
        string filter = "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*")
    {
        var list = GetPath(path, kname, prompt: prompt, value: value, filter: filter);
        // GetPath returns an empty list rather than null when the dialog is cancelled, so this
        // yields null on cancel and the first chosen path otherwise.
        return list?.FirstOrDefault();
    }
    /// <summary>
    /// อ่าน path จากรีจิสทรี ถ้าไม่มีให้ใช้ value
    /// ถ้าอ่าน path ได้ ให้เลือกต่อจากโฟลเดอร์และไฟล์เดิม
    /// ถ้าเลือกไฟล์สำเร็จ ให้บันทึก path ลงรีจิสทรี
    /// </summary>
    /// <param name="path">path ของ registry ที่ต้องการบันทึกหรืออ่าน</param>
    /// <param name="kname">ชื่อค่าใน registry ที่ต้องการบันทึกหรืออ่าน</param>
    /// <param name="multiple">เลือกได้หลายไฟล์หรือไม่ (Default เป็น false)</param>
    /// <param name="prompt">ข้อความ prompt ของหน้าต่างเลือกไฟล์</param>
    /// <param name="value">ค่าเดิม</param>
    /// <param name="filter">ตัวกรองชื่อไฟล์</param>
    /// <returns>คืนค่า List ของ path ไฟล์ที่เลือก หรือ List ว่างถ้าไม่ได้เลือก</returns>
    public static List<string> GetPath(string path, string kname, bool multiple = false, string prompt = "", string value = "",
        string filter = "Drawing (*.dwg)|*.dwg|All files (*.*)|*.*")
    {
        // The stored path wins over the caller's value; the caller's value is used only as the
        // default when nothing has been saved yet.
        value = Regs.Get(path, kname, value, RegTFType.YesNo);
        var openFileDialog = new OpenFileDialog
        {
            Title = prompt != "" ? prompt : "\nSelect file",
            Filter = filter
        };
        if (value != "")
        {
            // Splitting the remembered path reopens the dialog in the last folder with the last
            // file preselected.
            openFileDialog.InitialDirectory = Path.GetDirectoryName(value);
            openFileDialog.FileName = Path.GetFileName(value);
        }
        openFileDialog.Multiselect = multiple; // Allow multiple file selection
        var result = openFileDialog.ShowDialog();
        if (result == DialogResult.OK) // Test result.
        {
            // Only FileName is saved, so with multiple selection just one of the chosen paths is
            // remembered for next time.
            Regs.Set(path, kname, openFileDialog.FileName, RegTFType.YesNo);
            return openFileDialog.FileNames.ToList();
        }
        else
        {
            // Cancel or close gives an empty list, not null, and leaves the stored path unchanged.
            return [];
        }
    }

}
