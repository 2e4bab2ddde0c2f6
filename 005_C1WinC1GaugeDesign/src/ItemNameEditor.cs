using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Collections.Generic;

namespace C1.Win.C1Gauge.Design
{
	/// <summary>
	/// Provides a base for item name editors.
	/// </summary>
	public abstract class ItemNameEditor : UITypeEditor
	{
		private IWindowsFormsEditorService _service;
		private ListBox _lb;
		private bool _canceled;
		private static StringFormat _stringFormat;

		static ItemNameEditor()
		{
			_stringFormat = (StringFormat)StringFormat.GenericDefault.Clone();
			_stringFormat.LineAlignment = StringAlignment.Center;
			_stringFormat.FormatFlags |= StringFormatFlags.NoWrap;
		}

		// ** ctor

		/// <summary>
		/// Initializes a new instance of the <see cref="ItemNameEditor"/> class.
		/// </summary>
		public ItemNameEditor()
		{
			_lb = new MyListBox(this);
			_lb.BorderStyle = BorderStyle.None;
			_lb.IntegralHeight = false;
			_lb.ItemHeight = 18;
			_lb.DrawMode = DrawMode.OwnerDrawFixed;
			_lb.DrawItem += new DrawItemEventHandler(OnDrawItem);
			_lb.MouseClick += new MouseEventHandler(OnMouseClick);
		}

		internal void SetCancel()
		{
			_canceled = true;
		}

		// ** event handlers

		private void OnDrawItem(object sender, DrawItemEventArgs e)
		{
			e.DrawBackground();
			ListBox.ObjectCollection items = _lb.Items;
			if (e.Index >= 0 && e.Index < items.Count)
			{
				Brush brush = SystemBrushes.WindowText;
				if ((e.State & DrawItemState.Selected) == DrawItemState.Selected)
				{
					brush = SystemBrushes.Window;
				}
				e.Graphics.DrawString((string)items[e.Index], e.Font, brush, e.Bounds, _stringFormat);
			}
		}

		private void OnMouseClick(object sender, MouseEventArgs e)
		{
			if (((ListBox)sender).IndexFromPoint(e.X, e.Y) != -1)
			{
				_service.CloseDropDown();
			}
		}

		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext ctx)
		{
			return UITypeEditorEditStyle.DropDown;
		}

		/// <summary>
		/// Edits the specified value.
		/// </summary>
		/// <param name="context">An <see cref="ITypeDescriptorContext"/> that can be used to gain additional context information.</param>
		/// <param name="provider">An <see cref="IServiceProvider"/> that this editor can use to obtain services.</param>
		/// <param name="value">The object to edit.</param>
		/// <returns>An edited value.</returns>
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			_service = null;
			if (context != null && provider != null)
			{
				_service = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
			}
			if (_service != null)
			{
				IList lst = _lb.Items;
				// The list is filled from the edited object each time, so the names reflect its
				// current state; FillItemNames is expected to clear the list first, since it is
				// not cleared here.
				FillItemNames(context.Instance, lst);
				int count = lst.Count;
				_lb.SelectedIndex = -1;
				// A null or empty name selects nothing; a name not present in the list also leaves
				// no selection.
				string val = (string)value;
				if (!string.IsNullOrEmpty(val))
				{
					for (int i = 0; i < count; i++)
					{
						if (val.Equals(lst[i]))
						{
							_lb.SelectedIndex = i;
							break;
						}
					}
				}
				// Name lists show up to 12 rows before scrolling; with 12 items of 18 the height
				// is 220.
				if (count > 12)
				{
					count = 12;
				}
				_lb.Height = count * _lb.ItemHeight + 4;
				_canceled = false;
				_service.DropDownControl(_lb);
				count = _lb.SelectedIndex;
				if (!_canceled && count >= 0)
				{
					// The result is the list entry itself, which is the string added by
					// FillItemNames.
					value = lst[count];
				}
				_service = null;
			}
			return value;
		}

		// ** a ListBox that reacts on Escape

		private class MyListBox : ListBox
		{
			private ItemNameEditor _editor;

			internal MyListBox(ItemNameEditor editor)
			{
				_editor = editor;
			}

			protected override bool IsInputKey(Keys keyData)
			{
				if (keyData == Keys.Escape)
				{
					_editor.SetCancel();
				}
				return base.IsInputKey(keyData);
			}
		}

		/// <summary>
		/// Fills the list with the names offered for the given instance; an instance of an
		/// unsupported type leaves the list as it is.
		/// </summary>
		internal abstract void FillItemNames(object instance, IList list);
	}

	/// <summary>
	/// Provides an editor for editing the ShapeName for the gauge components.
	/// </summary>
	public class GaugeShapeNameEditor : ItemNameEditor
	{
		internal override void FillItemNames(object instance, IList list)
		{
			if (instance is C1GaugeClipping)
			{
				((C1GaugeClipping)instance).FillShapeNames(list);
			}
		}
	}

	/// <summary>
	/// Provides an editor for editing common font names for the C1GaugeDecorator and the C1GaugeCaption classes.
	/// </summary>
	public class CommonFontNameEditor : ItemNameEditor
	{
		internal override void FillItemNames(object instance, IList list)
		{
			// Decorators and captions each provide their own font names, so both types are
			// checked.
			if (instance is C1GaugeDecorator)
			{
				((C1GaugeDecorator)instance).FillCommonFontNames(list);
			}
			else if (instance is C1GaugeCaption)
			{
				((C1GaugeCaption)instance).FillCommonFontNames(list);
			}
		}
	}

	/// <summary>
	/// Provides an editor for editing common image names for the C1GaugeImage class.
	/// </summary>
	public class CommonImageNameEditor : ItemNameEditor
	{
		internal override void FillItemNames(object instance, IList list)
		{
			if (instance is C1GaugeImage)
			{
				((C1GaugeImage)instance).FillCommonImageNames(list);
			}
		}
	}

	/// <summary>
	/// Provides an editor for editing the NumericColorMapName property for the C1GaugeDecorator class.
	/// </summary>
	public class ColorMapNameEditor : ItemNameEditor
	{
		internal override void FillItemNames(object instance, IList list)
		{
			if (instance is C1GaugeDecorator)
			{
				((C1GaugeDecorator)instance).FillColorMapNames(list);
			}
		}
	}

	/// <summary>
	/// Provides an editor for editing the ImageMapName property for the C1GaugeDecorator class.
	/// </summary>
	public class ImageMapNameEditor : ItemNameEditor
	{
		internal override void FillItemNames(object instance, IList list)
		{
			if (instance is C1GaugeDecorator)
			{
				((C1GaugeDecorator)instance).FillImageMapNames(list);
			}
		}
	}
}
