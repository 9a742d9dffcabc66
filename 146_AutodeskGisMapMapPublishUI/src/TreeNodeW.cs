using System.Windows.Forms;

namespace Autodesk.Gis.Map.MapPublish.UI
{
	/// <summary>
	/// Summary description for TreeNodeW.
	/// </summary>
	public class TreeNodeW
	{
		public TreeNode Node
		{
			get{return myNode;}
			set{myNode=value;}
		}
		public int ImageIndex
		{
			get{return imageIndex;}
			set{imageIndex=value;}
		}
		public int SelectedImageIndex
		{
			get{return selectedImageIndex;}
			set{selectedImageIndex=value;}
		}

		TreeNode myNode;
		int imageIndex;
		int selectedImageIndex;

		/// <summary>
		/// When the node's image index is -1, the tree view's index is used instead. So a node with
		/// -1 must already belong to a tree view when it is wrapped.
		/// </summary>
		public TreeNodeW(TreeNode newnode)
		{
			myNode=newnode;
			selectedImageIndex=newnode.SelectedImageIndex;
			imageIndex=newnode.ImageIndex;

			//if the treenode doesnt have image index, take that of treeview
			if(selectedImageIndex==-1)
				selectedImageIndex=newnode.TreeView.SelectedImageIndex;
			if(imageIndex==-1)
				imageIndex=newnode.TreeView.ImageIndex;
		}

		/// <summary>
		/// Only ImageIndex changes. Selecting shows the stored selected image as the node's normal
		/// image, and SelectedImageIndex stays as it is until Reset.
		/// </summary>
		public static void DoSelect(TreeNodeW nodeW,bool toSelect)
		{
			if(toSelect)
				nodeW.myNode.ImageIndex=nodeW.selectedImageIndex;
			else
				nodeW.myNode.ImageIndex=nodeW.imageIndex;
		}

		/// <summary>
		/// Reset the node's images to what was there when it was first added to the treeview
		/// </summary>
		public void Reset()
		{
			myNode.ImageIndex = imageIndex;
			myNode.SelectedImageIndex = selectedImageIndex;
		}
	}
}
