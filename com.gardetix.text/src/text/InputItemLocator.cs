/*
 * Immutable value that locates an input item by unit, component and item index. Equality and
 * hashing are built from all three shorts, so equal locators give equal hashes and can serve as
 * dictionary keys.
 */
using System;

namespace com.gardetix.text
{
	public sealed class InputItemLocator
	{
		readonly short unitIndex;
		readonly short componentIndex;
		readonly short itemIndex;
		public short UnitIndex
		{
			get
			{
				return unitIndex;
			}
		}
		public short ComponentIndex
		{
			get
			{
				return componentIndex;
			}
		}
		public short ItemIndex
		{
			get
			{
				return itemIndex;
			}
		}
		public InputItemLocator(short unitIndex, short componentIndex, short itemIndex)
		{
			this.unitIndex = unitIndex;
			this.componentIndex = componentIndex;
			this.itemIndex = itemIndex;
		}
		public sealed override bool Equals(object obj)
		{
			if(this == obj)
			{
				return true;
			}
			var item = obj as InputItemLocator;
			if(null != item)
			{
				return unitIndex.Equals(item.unitIndex) && componentIndex.Equals(item.componentIndex) && itemIndex.Equals(item.itemIndex);
			}
			return false;
		}
		public sealed override int GetHashCode()
		{
			// Folds the fields with 17 and 37. For (1, 2, 3): 17*37+1 = 630, then 630*37+2 =
			// 23312, then 23312*37+3 = 862547. Even 32767 in every field stays far below int
			// overflow.
			int result = 17;
			result = 37 * result + unitIndex;
			result = 37 * result + componentIndex;
			result = 37 * result + itemIndex;
			return result;
		}
	}
}
