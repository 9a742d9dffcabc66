/*
 * Holds one triangle as three int indices and a material id; VesperFormat stores it as four
 * consecutive Int32 values.
 */
namespace ObreRel.Data.Vesper {
    public class VesperTriangleFace {
        public int IndexA { get; set; }
        public int IndexB { get; set; }
        public int IndexC { get; set; }
        public int MaterialId { get; set; }

        public VesperTriangleFace() { }

        /// <summary>
        /// Leaves MaterialId at its default of 0, which is the value written if it is never set.
        /// </summary>
        public VesperTriangleFace(int indexA, int indexB, int indexC) {
            IndexA = indexA;
            IndexB = indexB;
            IndexC = indexC;
        }

        public VesperTriangleFace(int indexA, int indexB, int indexC, int materialId) {
            IndexA = indexA;
            IndexB = indexB;
            IndexC = indexC;
            MaterialId = materialId;
        }
    }
}
