/*
 * Base for plot library commands. Execute shows a message box instead while Enabled is false;
 * otherwise it runs the subclass's ExecuteCommand and then reports the command to the library
 * through IPltCommandExecuted. A subclass sets suspendExecutedEvent when it must report later
 * itself, as the create-new command does after its dialog. GetGroup finds the library group that a
 * tree node belongs to.
 */
using System.Collections.Generic;
using Renritor.Plot.Data;
using Renritor.Plot.Web.Components.PlotLibrary.Widgets;
using Renritor.Plot.Web.Properties;

namespace Renritor.Plot.Web.Components.PlotLibrary.Command
{
	public abstract class PltCommand : IPltCommand
	{
		private string resourceKey;
		private string resourceText;
		private ICollection<System.Exception> exceptions;

		protected PltPlotLibrary library;
		/// <summary>
		/// When true, Execute skips the library notification; it starts false for each command.
		/// </summary>
		protected bool suspendExecutedEvent;

		private bool enabled;

		public PltCommand(PltPlotLibrary library, string resourceKey, string resourceText)
		{
			this.library = library;
			suspendExecutedEvent = false;
			enabled = true;
			this.resourceKey = resourceKey;
			this.resourceText = resourceText;
			exceptions = new List<System.Exception>();
		}

		public string ResourceKey
		{
			get
			{
				return resourceKey;
			}
		}
		
		public string ResourceText
		{
			get
			{
				return resourceText;
			}
		}

		public bool Enabled
		{
			get
			{
				return enabled;
			}
			set
			{
				enabled = value;
			}
		}

		public void Execute()
		{
			if (!enabled)
			{
				library.Application.MessageBox(Resources.CommandNotAvailableMessage, resourceText);
				return;
			}

			ExecuteCommand();
			if (!suspendExecutedEvent)
			{
				library.IPltCommandExecuted(this);
			}
		}

		protected abstract void ExecuteCommand();

		public ICollection<System.Exception> ExceptionsDuringExecution
		{
			get
			{
				return exceptions;
			}
		}

		/// <summary>
		/// Returns the node's own group. For a tagged item that is not a group, such as a plot, it
		/// returns the parent node's group. It returns null for a null or untagged node, or when
		/// neither tag holds a group.
		/// </summary>
		protected IPlotLibraryGroup GetGroup(Forms.TreeNode node)
		{
			if (node == null)
			{
				return null;
			}

			IPlotLibraryGroup group = null;

			if (node.Tag is PltTreeNodeTag) // when not created new plot (default) node Tag is ""
			{
				PltTreeNodeTag tag = node.Tag as PltTreeNodeTag;
				if (tag != null)
				{
					Forms.TreeNode selectedNode = node;
					group = tag.NodeItem as IPlotLibraryGroup;
					if (group == null)
					{
						selectedNode = node.ParentNode;
						PltTreeNodeTag parentTag = selectedNode.Tag as PltTreeNodeTag;
						if (parentTag != null)
							group = parentTag.NodeItem as IPlotLibraryGroup;
					}
				}
			}
			return group;
		}

		protected void HandleExceptions(ICollection<System.Exception> exceptions)
		{
		}
	}
}
