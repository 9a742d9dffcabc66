/*
 * Base for the model classes. It raises PropertyChanged and ModelChanged when a property changes,
 * and it relays ModelChanged from child objects and collections, so a change anywhere below an
 * object reaches that object's ModelChanged subscribers. Subclasses supply AddToDom and Clone and
 * create their child objects in InitializeComplexMembers, which both constructors call first.
 */
using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Xml;
using System.IO;
using System.Windows;

namespace Autodesk.Gis.ObjectModels.DrawingSource
{
	public abstract class DrawingSourceObject : INotifyPropertyChanged
	{
		public DrawingSourceObject()
		{
			InitializeComplexMembers();
		}

		public DrawingSourceObject(XmlNode node)
		{
			InitializeComplexMembers();
		}

		private EventHandler _ModelChanged;
		public event EventHandler ModelChanged
		{
			// Changes to the subscriber list are serialized by locking on the instance.
			add { lock(this) { _ModelChanged += value; } }
			remove { lock(this) { _ModelChanged -= value; } }
		}

		private PropertyChangedEventHandler _PropertyChanged;
		public event PropertyChangedEventHandler PropertyChanged
		{
			add { lock(this) { _PropertyChanged += value; } }
			remove { lock(this) { _PropertyChanged -= value; } }
		}

		public string ToXml()
		{
			XmlDocument doc = new XmlDocument();
			// object.ToString gives the full type name, so the root element takes the part after
			// the last dot. For example, "Autodesk.Gis.ObjectModels.DrawingSource.Extent" becomes
			// "Extent".
			string name = base.ToString().Substring(base.ToString().LastIndexOf('.') + 1);
			XmlElement node = doc.CreateElement(name);
			doc.AppendChild(node);
			this.AddToDom(doc, node);

			StringWriter writer = new StringWriter();
			XmlTextWriter xmlWriter = new XmlTextWriter(writer);
			doc.WriteTo(xmlWriter);

			return writer.ToString();
		}

		public abstract void AddToDom(XmlDocument doc, XmlElement node);

		public abstract DrawingSourceObject Clone();

		protected void OnPropertyChanged(string info)
		{
			PropertyChangedEventArgs args = new PropertyChangedEventArgs(info);
			if (_PropertyChanged != null) _PropertyChanged(this, args);
			if (_ModelChanged != null) _ModelChanged(this, args);
		}

		protected virtual void InitializeComplexMembers()
		{}

		/// <summary>
		/// On Add, each new item's ModelChanged is hooked to OnChildModelChanged, and on Remove it
		/// is unhooked. Other actions change no subscriptions. ModelChanged is then raised with the
		/// collection as the sender.
		/// </summary>
		protected void OnCollectionChanged(object sender, NotifyCollectionChangedEventArgs args)
		{
			switch (args.Action)
			{
				case NotifyCollectionChangedAction.Add:
					foreach (DrawingSourceObject newItem in args.NewItems)
						newItem.ModelChanged += new EventHandler(OnChildModelChanged);
					break;
				case NotifyCollectionChangedAction.Remove:
					foreach (DrawingSourceObject oldItem in args.OldItems)
						oldItem.ModelChanged -= new EventHandler(OnChildModelChanged);
					break;
				default:
					break;
			}

			if (_ModelChanged != null) _ModelChanged(sender, args);
		}

		/// <summary>
		/// Passes on the original sender, so listeners can see which child changed.
		/// </summary>
		protected void OnChildModelChanged(object sender, EventArgs args)
		{
			if (_ModelChanged != null) _ModelChanged(sender, args);
		}
	}
}
