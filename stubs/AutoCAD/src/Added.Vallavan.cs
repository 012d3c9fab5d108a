// A plain stand-in for AutoCAD's .NET API, written for this project: members that the vallavan plug-in's
// core calls and the rest of the stand-in lacks.
using System.Linq;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Group
    {
        /// <summary>Inserts the ids not yet in the group at index, in their order.</summary>
        public void InsertAt(int index, ObjectIdCollection c)
        {
            foreach (ObjectId id in c.Cast<ObjectId>().Reverse()) InsertAt(index, id);
        }
    }
}
