/*
 * Lets the user add and remove items of a bound collection through the standard New and Delete
 * commands, without needing a typed collection interface. When ItemsSource changes, the public Add
 * and Remove methods of the underlying collection are looked up by reflection and kept. The
 * command handlers invoke those methods, and each can-execute handler enables its command only
 * while its method was found. New items come from the NewItem factory or, if that is unset, from a
 * parameterless constructor of the collection's first generic type argument.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Input;

namespace MELDERIA.Toolkit.WPF.Controls
{
	[TemplatePart(Name = "PART_ListView", Type = typeof(ListView))]
	public class CollectionEditor : Control
	{
		public static readonly DependencyProperty ItemsSourceProperty = DependencyProperty.Register(nameof(ItemsSource), typeof(IEnumerable), typeof(CollectionEditor), new PropertyMetadata(OnItemsSourceChanged));

		/// <summary>
		/// Public Add method of the current underlying collection, or null when there is none;
		/// whether it is set decides if the New command is enabled.
		/// </summary>
		MethodInfo? AddToItemsSource;

		MethodInfo? RemoveFromItemsSource;

		[System.ComponentModel.Bindable(true)]
		[System.ComponentModel.Category("Content")]
		public IEnumerable ItemsSource
		{
			get => (IEnumerable)GetValue(ItemsSourceProperty);
			set => SetValue(ItemsSourceProperty, value);
		}

		static void OnItemsSourceChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
		{
			if (d is CollectionEditor editor)
			{
				if (e.NewValue is IEnumerable enumerable)
				{
					var itemsSource = GetActualItemsSource(enumerable);
					// Lookup is by name on the runtime type, not through ICollection<T>. List<T>
					// yields its Add, while an array has no public Add, so the method stays null
					// and New is disabled.
					editor.AddToItemsSource = itemsSource.GetType().GetMethod(nameof(ICollection<int>.Add));
					editor.RemoveFromItemsSource = itemsSource.GetType().GetMethod(nameof(ICollection<int>.Remove));
				}
				else
				{
					// A null source clears both methods, which disables both commands.
					editor.AddToItemsSource = editor.RemoveFromItemsSource = null;
				}
			}
		}

		public readonly static DependencyProperty ItemTemplateProperty = DependencyProperty.Register(nameof(ItemTemplate), typeof(DataTemplate), typeof(CollectionEditor));

		[System.ComponentModel.Bindable(true)]
		[System.ComponentModel.Category("Content")]
		public DataTemplate ItemTemplate
		{
			get => (DataTemplate)GetValue(ItemTemplateProperty);
			set => SetValue(ItemTemplateProperty, value);
		}

		public readonly static DependencyProperty NewItemProperty = DependencyProperty.Register(nameof(NewItem), typeof(Func<object>), typeof(CollectionEditor));

		/// <summary>
		/// Function to create a new item for the collection. Must return null if no item is to be added.
		/// </summary>
		public Func<object> NewItem
		{
			get => (Func<object>)GetValue(NewItemProperty);
			set => SetValue(NewItemProperty, value);
		}

		public readonly static DependencyProperty SelectedItemProperty = DependencyProperty.Register(nameof(SelectedItem), typeof(object), typeof(CollectionEditor));

		[System.ComponentModel.Category("Appearance")]
		public object SelectedItem
		{
			get => GetValue(SelectedItemProperty);
			set => SetValue(SelectedItemProperty, value);
		}

		public readonly static DependencyProperty ViewProperty = DependencyProperty.Register(nameof(View), typeof(ViewBase), typeof(CollectionEditor));

		public ViewBase View
		{
			get => (ViewBase)GetValue(ViewProperty);
			set => SetValue(ViewProperty, value);
		}

		static CollectionEditor()
		{
			FrameworkElement.DefaultStyleKeyProperty.OverrideMetadata(typeof(CollectionEditor), new FrameworkPropertyMetadata(typeof(CollectionEditor)));
		}

		public CollectionEditor()
		{
			// The commands are bound on the control itself, so New and Delete raised from inside
			// its template route up to these handlers.
			CommandBindings.Add(new CommandBinding(ApplicationCommands.New, AddItem, CanAddItem));
			CommandBindings.Add(new CommandBinding(ApplicationCommands.Delete, DeleteItem, CanDeleteItem));
		}

		void AddItem(object sender, ExecutedRoutedEventArgs e)
		{
			var func = this.NewItem;

			if (func is null)
			{
				try
				{
					// For an ObservableCollection<Person> this yields Person. A null ItemsSource
					// fails on GetType and a non-generic collection fails on the index; both are
					// rewrapped below as the same InvalidOperationException.
					var newItemType = GetActualItemsSource(ItemsSource).GetType().GenericTypeArguments[0];
					if (newItemType.IsAbstract)
					{
						throw new InvalidOperationException("Could not infer Type of new Item through ItemsSource. Specify NewItem.");
					}
					// For string items the factory returns null, so the step below adds nothing.
					if (newItemType == typeof(string))
					{
						func = () => null;
					}
					else
					{
						// Activator can create the item only if the type has a public
						// parameterless constructor.
						func = () => Activator.CreateInstance(newItemType);
					}
				}
				catch (NullReferenceException nre)
				{
					throw new InvalidOperationException("Could not infer Type of new Item through ItemsSource. Specify NewItem.", nre);
				}
				catch (IndexOutOfRangeException oore)
				{
					throw new InvalidOperationException("Could not infer Type of new Item through ItemsSource. Specify NewItem.", oore);
				}
			}

			var newItem = func();
			// The method is invoked on the unwrapped collection, the same object it was resolved
			// from.
			if (newItem is not null)
			{
				// Add
				AddToItemsSource!.Invoke(GetActualItemsSource(this.ItemsSource), new object[] { newItem });
			}
		}

		void CanAddItem(object sender, CanExecuteRoutedEventArgs e)
		{
			e.CanExecute = this.AddToItemsSource is not null;
		}

		/// <summary>
		/// The command parameter is the item to remove; the bool returned by Remove is ignored.
		/// </summary>
		void DeleteItem(object sender, ExecutedRoutedEventArgs e)
		{
			// Remove
			RemoveFromItemsSource!.Invoke(GetActualItemsSource(ItemsSource), new object[] { e.Parameter });
		}

		void CanDeleteItem(object sender, CanExecuteRoutedEventArgs e)
		{
			e.CanExecute = this.RemoveFromItemsSource is not null;
		}

		/// <summary>
		/// A CollectionView passed as ItemsSource is unwrapped to its SourceCollection, so methods
		/// are resolved on, and invoked against, the collection that actually stores the items.
		/// </summary>
		static IEnumerable GetActualItemsSource(IEnumerable enumerable)
		{
			return enumerable is CollectionView view ? view.SourceCollection : enumerable;
		}
	}
}
