/*
 * Typed wrapper over CollectionBase for CompareItem objects. The indexer yields null for an
 * element that is not a CompareItem. Add and Remove go straight to InnerList, which bypasses
 * CollectionBase's insert and remove hooks.
 */
using System;
using System.Collections;

namespace Evmenex.DMCMotion.Forms
{
    /// <summary>
    /// 比较点集合
    /// </summary>
    [Serializable]
    public class CompareCollection : CollectionBase
    {
        /// <summary>
        /// 获取比较点
        /// </summary>
        public CompareItem this[int index]
        {
            get { return this.InnerList[index] as CompareItem; }
        }

        /// <summary>
        /// 添加比较点
        /// </summary>
        public void Add(CompareItem item)
        {
            this.InnerList.Add(item);
        }

        /// <summary>
        /// 删除比较点
        /// </summary>
        public void Remove(CompareItem item)
        {
            this.InnerList.Remove(item);
        }
    }
}
