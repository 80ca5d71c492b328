/*
 * Defines an opening type that, when edited, copies each primitive's IOICutter and
 * IOIRepresentations text attributes into their starred counterparts, and deletes a starred copy
 * whose source is missing. It accepts placement only on hits that match the full ANY_MASK.
 */
using Dravarel.Adk;
using Dravarel.Adk.UI;

namespace Dravarel.MicroGDS.BIM
{
    class UserOpening : WallOpening
    {
        protected override void OnEditImp(PlainObj obj)
        {
            foreach (Primitive p in obj.GetPrimitives<Primitive>())
            {
                copyTextAtt(p, "IOICutter", "*IOICutter");
                copyTextAtt(p, "IOIRepresentations", "*IOIRepresentations");
            }
        }

        /// <summary>
        /// Mirrors one text attribute. If the source is absent or is not text, any existing target
        /// is removed, so the starred copy never outlives its source.
        /// </summary>
        private void copyTextAtt(IAttributed obj, string fromMnem, string toMnem)
        {
            TextAttributeDatum tad = obj.AttributeData[fromMnem] as TextAttributeDatum;
            if (tad != null)
                AttVal.Text(toMnem, tad.Text).StoreTo(obj);
            else
            {
                AttributeDatum ad = obj.AttributeData[toMnem];
                if (ad != null)
                    ad.Delete();
            }
        }

        public override HitGeometry OnPlacing(Hit what)
        {
            // Every bit of ANY_MASK must be set in the hit. A hit carrying only some of those bits
            // falls through to ALLOWED_REJECT.
            if ((HitGeometry.ANY_MASK & what.HitGeometry) != HitGeometry.ANY_MASK)
                return HitGeometry.ALLOWED_REJECT;
            else
                return HitGeometry.ALLOWED;
        }
    }
}
