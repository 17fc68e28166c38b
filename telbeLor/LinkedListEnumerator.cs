/*
 * Steps through a LinkedList one node at a time, starting from the head node given at
 * construction. A null current node marks the position before the first value, and Reset returns
 * to that position.
 */
#region using Statements
using System;
using System.Collections;
#endregion

namespace telbeLor
{
	/// <summary>
	/// Enumerates the values held in a LinkedList.
	/// </summary>
	public class LinkedListEnumerator :IEnumerator
	{
		#region Properties
		protected LinkedList omList;
		protected LinkedListNode omStartNode;
		protected LinkedListNode omCurrNode;

		#endregion

		public LinkedListEnumerator(LinkedList oList, LinkedListNode oHead)
		{
			this.omList = oList;
			this.omStartNode = oHead;
			this.omCurrNode = null;
		}

		#region IEnumerator members

		public virtual Object Current
		{get{return omCurrNode.Value;}}

		public virtual void Reset()
		{ omCurrNode = null; }

		/// <summary>
		/// Returns false once it passes the tail, or on the first call for an empty list. Read
		/// Current only after this returns true.
		/// </summary>
		public virtual bool MoveNext()
		{
			if (omCurrNode == null)
				omCurrNode = omStartNode;
			else
				omCurrNode = omCurrNode.Next;
			if(omCurrNode == null) return false;
			return true;
		}
		#endregion
	}
}
