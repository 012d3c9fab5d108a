using Autodesk.AutoCAD.DatabaseServices;
using Newtonsoft.Json;
using System.Collections.Generic;
using static AutoToc.cmdAssignRegions;

namespace AutoToc
{
    /// <summary>
    /// Only members without JsonIgnore are serialized, so the layout, the file and the plot
    /// settings persist, while document handles and computed layout data are rebuilt on each run.
    /// </summary>
    public class BlockToPlot
    {
        [JsonIgnore]
        public FindWhat FindWhat = FindWhat.None;
        public string Alignment { get; set; }
        public string FilePath { get; set; }
        public bool PlotLayout { get; set; } // true: kích thước theo layout, false: kích thước picked khung hoặc Extents3d
        public bool PlotModel { get; set; } // true: kích thước theo model, false: kích thước picked khung hoặc Extents3d

        public bool IsMain { get; set; } // true: block chính, false: được tìm được bởi WD
        [JsonIgnore] // Đánh số thứ tự block trên cùng 1 layout (block chinh, vugn2, vung3)
        public int PlotOrder { get; set; } // Đánh số thứ tự block trên cùng 1 layout (block chinh, vugn2, vung3)
        [JsonIgnore]
        public double RowCenterY { get; set; } // Số thứ tự theo trục y, Nhóm theo hàng ngang (chiều cao)
        [JsonIgnore]
        public double ColumnCenterX { get; set; } // Số thứ tự theo trục x, Nhóm theo khối dọc (chiều rộng)
        [JsonIgnore]
        public WDRegion WDRegion { get; set; } // Vùng dấu
        [JsonIgnore]
        public WDSave WDSave { get; set; } // Dữ liệu lấy khi tôi tạo vùng dấu

        [JsonIgnore]
        public Extents3d Extents3d { get; set; } // Tạm thời khi lấy dữ liệu, và gán vào WDRegion
        /// <summary>
        /// Extents3d is held in the block's own coordinates; when there is a block reference, the
        /// block transform maps it into drawing coordinates.
        /// </summary>
        public Extents3d RealExtents3d
        {
            get
            {
                if (BlockReference != null)
                {
                    return Extents3d.Trans(BlockReference.BlockTransform);
                }
                else
                {
                    return Extents3d;
                }
            }
        }
        [JsonIgnore]
        public BlockReference BlockReference { get; set; }
        [JsonIgnore]
        public List<(Entity att, ObjectId attId)> Atts { get; set; }
        [JsonIgnore]
        public Curve Curve { get; set; }
        [JsonIgnore]
        public bool Compare { get; set; }
        /// <summary>
        /// -1 marks the header row in DefineItem, so -1 has to stay unused by real title blocks.
        /// </summary>
        public int TabOrder { get; set; }
        [JsonIgnore]
        public int IndexInAll { get; set; } // Số thứ tự tìm thấy trong tất cả các layout. Hữu ích trong mỗi khi thao tác như xóa item, add item.
        [JsonIgnore]
        public int CountLayout { get; set; }
        [JsonIgnore]
        public int CountFile { get; set; }
        [JsonIgnore]
        public int CountAll { get; set; }
        [JsonIgnore]
        public bool LayoutExists { get; set; } // Layout tồn tại trên Model
        [JsonIgnore]
        public bool FileExists {  get; set; } // File tồn tại trên máy không
        /// <summary>
        /// This is serialized although ObjectIds are tied to an open drawing session, while
        /// ViewName is not serialized.
        /// </summary>
        public ObjectId View { get; set; }
        [JsonIgnore]
        public string ViewName { get; set; }
        [JsonIgnore]
        public ObjectId Layout { get; set; }  // ObjectID của Layout
        public string LayoutName { get; set; } // Tên Layout
        /// <summary>
        /// Both flags start true, so a record counts as present until a check sets them otherwise.
        /// </summary>
        public BlockToPlot()
        {
            LayoutExists = true;
            FileExists = true;
        }
    }
}
