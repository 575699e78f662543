/*
 * Keeps the loaded controller objects in insertion order. It gives counted and indexed access and
 * finds a card by model id and card id with a linear scan.
 */
using System.Collections.Generic;

namespace Evmenex.DMCMotion.Motions
{
    /// <summary>
    /// 控制卡集合
    /// </summary>
    public class MotionControllerCollection
    {
        private List<MotionControllerBase> _Items = new List<MotionControllerBase>();

        /// <summary>
        /// 数量
        /// </summary>
        public int Count
        {
            get { return _Items.Count; }
        }

        public MotionControllerBase this[int index]
        {
            get { return _Items[index]; }
        }

        /// <summary>
        /// 按卡类型和卡号查找, null when no such card is held.
        /// </summary>
        public MotionControllerBase GetItem(int cardType, int cardId)
        {
            for (int i = 0; i < _Items.Count; i++)
            {
                MotionControllerBase item = _Items[i];
                // The first match wins, so a duplicate model/id pair added later is never
                // returned.
                if (item.ControllerFeature.ModelId == cardType && item.ControllerFeature.CardId == cardId)
                    return item;
            }
            return null;
        }

        public void Add(List<MotionControllerBase> items)
        {
            // Appends without any check for duplicates. A null list throws ArgumentNullException.
            _Items.AddRange(items);
        }

        public void Clear()
        {
            _Items.Clear();
        }
    }
}
