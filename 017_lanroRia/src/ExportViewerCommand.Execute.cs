using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.Json;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

namespace lanroRia
{
    public partial class ExportViewerCommand
    {
        private const double FT_TO_M = 0.3048;

        /// <summary>Rounded to 0.1 mm as a decimal, so the JSON holds short numbers such as 0.15.</summary>
        private static decimal Round4(double v) => Math.Round((decimal)v, 4);

        /// <summary>
        /// Collects every model element with geometry, groups them by level and type into construction
        /// phases (level elevation first, then foundation, column, beam, floor, wall), and writes the
        /// viewer page with the phases embedded as JSON. Points are in metres with the viewer's Y up:
        /// model Z goes to Y and model Y to Z.
        /// </summary>
        public Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements)
        {
            Document doc = commandData.Application.ActiveUIDocument.Document;

            var dialog = new System.Windows.Forms.SaveFileDialog();
            dialog.Filter = "HTML 3D Viewer (*.html)|*.html";
            dialog.Title = "Hiển thị Tiến độ 4D BIM (vallaVan)";
            dialog.FileName = "vallaVan_4D_Viewer.html";
            if (dialog.ShowDialog() != System.Windows.Forms.DialogResult.OK) return Result.Cancelled;

            try
            {
                var opts = new Options();
                var allMeshes = new List<MeshExportData>();
                foreach (Element elem in new FilteredElementCollector(doc).WhereElementIsNotElementType())
                {
                    if (elem.Category == null) continue;
                    double vol = 0, area = 0;
                    List<TriangleData> tris = ExtractTriangles(elem, opts, ref vol, ref area);
                    if (tris.Count == 0) continue;
                    allMeshes.Add(new MeshExportData
                    {
                        TypeKey = GetTypeKey(elem),
                        LevelElevation = GetElementLevelElevation(doc, elem),
                        LevelName = GetElementLevelName(doc, elem),
                        Vertices = tris.SelectMany(t => new[] { t.V0, t.V1, t.V2 }).ToList(),
                        ElementName = elem.Name,
                        Volume = vol,
                        SurfaceArea = area
                    });
                }

                // Nothing is written when the model holds no element with geometry.
                if (allMeshes.Count == 0)
                {
                    TaskDialog.Show("4D BIM", "Không tìm thấy cấu kiện 3D hợp lệ.");
                    return Result.Failed;
                }

                var groups = allMeshes.GroupBy(m => new { m.LevelName, m.LevelElevation, m.TypeKey })
                                      .OrderBy(g => g.Key.LevelElevation)
                                      .ThenBy(g => GetTypeOrder(g.Key.TypeKey))
                                      .ToList();

                var phases = groups.Select((g, i) => new
                {
                    phase = i,
                    level = g.Key.LevelName,
                    type = g.Key.TypeKey,
                    label = GetTypeLabel(g.Key.TypeKey),
                    color = GetTypeColor(g.Key.TypeKey),
                    count = g.Count(),
                    meshes = g.Select(m => new
                    {
                        v = m.Vertices.SelectMany(p => new[] { Round4(p.X * FT_TO_M), Round4(p.Z * FT_TO_M), Round4(p.Y * FT_TO_M) }),
                        vol = Round4(m.Volume * FT_TO_M * FT_TO_M * FT_TO_M),
                        area = Round4(m.SurfaceArea * FT_TO_M * FT_TO_M)
                    })
                });

                string html = GenerateHtml(JsonSerializer.Serialize(phases), groups.Count, doc.Title);
                File.WriteAllText(dialog.FileName, html, Encoding.UTF8);

                List<PhaseData> summary = groups.Select(g => new PhaseData { Level = g.Key.LevelName, Type = GetTypeLabel(g.Key.TypeKey), Count = g.Count() }).ToList();
                TaskDialog.Show("vallaVan 4D BIM",
                    $"Đã xuất {allMeshes.Count} cấu kiện, {summary.Count} giai đoạn thi công:\n" +
                    string.Join("\n", summary.Select(p => $"{p.Level} — {p.Type}: {p.Count}")) +
                    $"\nTệp: {dialog.FileName}\nMở file HTML bằng trình duyệt Web để bắt đầu mô phỏng.");
                return Result.Succeeded;
            }
            catch (Exception ex)
            {
                TaskDialog.Show("Lỗi Export BIM4D", ex.Message + "\n" + ex.StackTrace);
                return Result.Failed;
            }
        }
    }
}
