/*
 * Paints a Windows Forms button bar made of groups and items, and raises its selection, click,
 * layout and owner-draw events. OnDrawBackground is the paint path shown here: it fills the
 * background from a theme renderer or a format style and frames the border. For a paint event it
 * then draws the group background and items of bj, followed by the group headers. Each drawing
 * step first offers its area to DrawButtonBarArea handlers and draws its own version only when
 * Handled stays false. The field ez carries the current border rectangle between steps, and
 * MakeScrollButtonsState sets ec and ef from where the first and last visible items of bj sit
 * against _baseRectangle.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.ComponentModel;
using System.Windows.Forms;
using Janus.Windows.Common;
using Janus.Windows.Common.Layouts;
using Janus.Windows.ButtonBar.Internal;

namespace Janus.Windows.ButtonBar
{
	public partial class ButtonBar : Control, ISupportInitialize, IJanusXmlLayoutsSupport, IJanusControl
	{
		/// <summary>
		/// Read-only here and returns the stored field; the DefaultValue attribute lets the
		/// designer skip serializing Stretched.
		/// </summary>
		[DefaultValue(ImageDrawMode.Stretched)]
		[Description("Specifies how the background image of the ButtonBar is drawn.")]
		public ImageDrawMode BackgroundImageDrawMode
		{
			get
			{
				return backgroundImageDrawMode;
			}
		}

		[DefaultValue(Janus.Windows.ButtonBar.SelectionArea.Image)]
		[Description("Specifies which part of the ButtonBarItem objects will be selected when the mouse pointer moves over them.")]
		public SelectionArea SelectionArea
		{
			get
			{
				return selectionArea;
			}
			set
			{
				// Only a real change resets the mouse-down item bounds; assigning the current
				// value does nothing.
				if (selectionArea != value)
				{
					selectionArea = value;
					ResetMouseDownItemBounds();
				}
			}
		}

		/// <summary>
		/// Content visibility makes the designer serialize the properties of the returned object
		/// rather than replace the object, which is why there is no setter.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Description("Returns the ButtonBarAreasStyle object used to specify the Style for the areas in the ButtonBar control.")]
		public ButtonBarVisualStyleAreas VisualStyleAreas
		{
			get
			{
				return visualStyleAreas;
			}
		}

		[Description("Specifies the the appearance for the ButtonBar control.")]
		[DefaultValue(Janus.Windows.ButtonBar.VisualStyle.Standard)]
		public VisualStyle VisualStyle
		{
			get
			{
				return visualStyle;
			}
		}

		[Description("Indicates the appearance of the ButtonBarItem objects in the ButtonBar control.")]
		[DefaultValue(Janus.Windows.ButtonBar.ItemAppearance.PopUp)]
		public ItemAppearance ItemAppearance
		{
			get
			{
				return _itemAppearance;
			}
			set
			{
				// Repaints only when the appearance actually changes, since OnDrawItem and
				// OnDrawText read _itemAppearance on every paint.
				if (_itemAppearance != value)
				{
					_itemAppearance = value;
					Invalidate();
				}
			}
		}

		/// <summary>
		/// Draws the header of each visible group in a6 whose Bounds overlap the invalid rectangle.
		/// The header style is built in two layers: clientFormatStyle cloned with cf, then that
		/// result cloned with each group's FormatStyle. Nothing is drawn while _groupsVisible is
		/// false.
		/// </summary>
		private void OnDrawGroups( Graphics g, Rectangle rectangle,
			ButtonBarFormatStyle clientFormatStyle )
		{
			if (!_groupsVisible)
			{
				return;
			}

			bool eventHandled = false;
			// Checked once per call, so groups are not each offered to handlers when nobody
			// subscribed for group headers.
			bool eventCreated = this.HasDrawnButtonBarAreaHandlers(OwnerDrawnArea.GroupHeader);			

			ButtonBarFormatStyle headerStyleClone = clientFormatStyle.Clone(cf);

			foreach (ButtonBarGroup group in a6)
			{
				if (!group.Visible)
				{
					continue;
				}
				
				// For example, rectangle (0,0,100,50) and group bounds (0,40,100,20) give
				// (0,40,100,10) and the header is drawn; bounds starting at y 60 give an empty
				// result and the group is skipped.
				Rectangle intersectRec = Rectangle.Intersect(rectangle, group.Bounds);

				if ((intersectRec.Width > 0) && (intersectRec.Height > 0))
				{
					ButtonBarFormatStyle headerClone = headerStyleClone.Clone(group.FormatStyle);

					if (eventCreated)
					{
						DrawButtonBarAreaEventArgs e = new DrawButtonBarAreaEventArgs(g, this, ButtonBarArea.GroupHeader, group.Bounds, group);
						this.OnDrawButtonBarArea(e);
						eventHandled = e.Handled;
					}

					if (!eventHandled)
					{
						//Draws group header
						this.OnDrawGroupHeader(g, group, group.Bounds, headerClone, true);
					}

					// Clone can hand back the same instance, so only a distinct object is
					// disposed; disposing the shared header style here would spoil it for the
					// groups that follow.
					if (headerClone != headerStyleClone)
					{
						headerClone.Dispose();
					}
				} 
			}        
		
			if (headerStyleClone != clientFormatStyle)
			{
				headerStyleClone.Dispose();
			}
		}

		/// <summary>
		/// Paints the background inside _baseRectangle, then the visible items of bj that touch the
		/// invalid rectangle. The caller's clip is saved, replaced by _baseRectangle for the whole
		/// call and restored at the end.
		/// </summary>
		private void OnDrawGroupBackground(Graphics g, Rectangle rectangle,
			ButtonBarFormatStyle clientFormatStyle)
		{
			// With no groups nothing is painted, and SelectedGroup is never read.
			if (Groups.Count <= 0)
			{
				return;
			}
			ButtonBarFormatStyle bckFormatStyle = null;

			Region oldRegion = g.Clip;
			Region clipRegion = new Region(_baseRectangle);
			g.Clip = clipRegion;
			bool eventHandled = false;
			bool eventCreated = this.HasDrawnButtonBarAreaHandlers(OwnerDrawnArea.GroupBackground);
			bool bckEventCreated = this.HasDrawnButtonBarAreaHandlers(OwnerDrawnArea.Items);

			// The background brush comes from clientFormatStyle layered with
			// _groupBackgroundFormatStyle and then with the selected group's
			// BackgroundFormatStyle.
			ButtonBarFormatStyle groupStyleClone = clientFormatStyle.Clone(_groupBackgroundFormatStyle);
			groupStyleClone = groupStyleClone.Clone(SelectedGroup.BackgroundFormatStyle);

			ButtonBarFormatStyle bckStyleClone = new ButtonBarFormatStyle(ch);
			Color bckForeColor = bckStyleClone.ForeColor;
			// A style from ch with no foreground color takes the client's, so item text still has
			// a color.
			if (bckForeColor.IsEmpty)
				bckStyleClone.ForeColor = clientFormatStyle.ForeColor;
			
			bckFormatStyle = bckStyleClone.Clone(SelectedGroup.ItemsFormatStyle);

			// While animating, the clip ends at the right or bottom edge of ez. For example, with
			// _baseRectangle.Left 10 and ez.Right 150, animRect is 140 wide whatever the width of
			// _baseRectangle.
			if (animate)
			{
				Rectangle animRect = _baseRectangle;

				if (_buttonBarOrientation == ButtonBarOrientation.Horizontal)
				{
					animRect.Width = ez.Right - _baseRectangle.Left;
				}
				else
				{
					animRect.Height = ez.Bottom - _baseRectangle.Top;
				}
				clipRegion.Dispose();
				clipRegion = new Region(animRect);
				g.Clip = clipRegion;

                if (eventCreated)
                {
                    DrawButtonBarAreaEventArgs e = new DrawButtonBarAreaEventArgs(g, this, ButtonBarArea.GroupBackground, animRect, null);
                    this.OnDrawButtonBarArea(e);
                    eventHandled = e.Handled;
                }

				if (!eventHandled)
				{
					this.OnDrawGroupBackground(g, animRect, groupStyleClone.GetBackBrush(animRect),
						rectangle);
				}

				// The full _baseRectangle clip is restored before the item pass, so items are not
				// cut by the narrower animation clip.
				clipRegion.Dispose();
                clipRegion = new Region(_baseRectangle);
                g.Clip = clipRegion;
			} 
			else
			{
				if (eventCreated)
                {
                    DrawButtonBarAreaEventArgs e = new DrawButtonBarAreaEventArgs(g, this, ButtonBarArea.GroupBackground, _baseRectangle, null);
                    this.OnDrawButtonBarArea(e);
                    eventHandled = e.Handled;
                }

				if (!eventHandled)
				{
					this.OnDrawGroupBackground(g, _baseRectangle,
						groupStyleClone.GetBackBrush(_baseRectangle),
						rectangle);
				}
			}

			// Cleared so that a handler that took over the group background does not also suppress
			// item drawing.
			eventHandled = false;

			Rectangle intersectRec = Rectangle.Intersect(rectangle, _baseRectangle);

			// LargeIcons tests only ItemBounds and paints just the item background; other views
			// test the union of ItemBounds and TextRect and paint the full item with OnDrawItem.
			if (bj.View == ButtonBarView.LargeIcons)
			{
				foreach (ButtonBarItem item in bj.Items)
				{
					if (!item.Visible)
					{
						// A hidden item loses its layout rectangles, so no stale bounds remain for
						// it.
						item.ItemBounds = Rectangle.Empty;
						item.TextRect = Rectangle.Empty;
						item.ImageRect = Rectangle.Empty;
						continue;
					}
					Rectangle ic = Rectangle.Intersect(intersectRec, item.ItemBounds);

					if (!ic.IsEmpty)
					{
						ButtonBarFormatStyle itemBckFormatStyle = 
							bckFormatStyle.Clone(item.FormatStyle);
						
						if (bckEventCreated)
                        {
                            DrawButtonBarAreaEventArgs e = new DrawButtonBarAreaEventArgs(g, this, ButtonBarArea.Item, item.ItemBounds, item);
                            this.OnDrawButtonBarArea(e);
                            eventHandled = e.Handled;
                        }

						if (!eventHandled)
						{
							this.OnDrawItemBackground(g, item, item.ItemBounds, itemBckFormatStyle, true);
						}
						
						if (itemBckFormatStyle != bckFormatStyle)
						{
							itemBckFormatStyle.Dispose();
						}
					}
				}
			} 
			else
			{
				foreach (ButtonBarItem item in bj.Items)
				{
					if (!item.Visible)
					{
						item.ItemBounds = Rectangle.Empty;
						item.TextRect = Rectangle.Empty;
						item.ImageRect = Rectangle.Empty;
						continue;
					}
					// For example, ItemBounds (10,10,32,32) and TextRect (50,18,80,16) unite to
					// (10,10,120,32), so text lying beside the icon also triggers a repaint.
					Rectangle area = Rectangle.Union(item.ItemBounds, item.TextRect);
					Rectangle ic = Rectangle.Intersect(intersectRec, area);

					if (!ic.IsEmpty)
					{
						ButtonBarFormatStyle itemBckFormatStyle = 					
							bckFormatStyle.Clone(item.FormatStyle);
						
						if (bckEventCreated)
                        {
                            DrawButtonBarAreaEventArgs e = new DrawButtonBarAreaEventArgs(g, this, ButtonBarArea.Item, item.ItemBounds, item);
                            this.OnDrawButtonBarArea(e);
                            eventHandled = e.Handled;
                        }

						if (!eventHandled)
						{
							this.OnDrawItem(g, item, itemBckFormatStyle, true);
						}

						if (itemBckFormatStyle != bckFormatStyle)
						{
							itemBckFormatStyle.Dispose();
						}
					}
				}
			}

			// Each clone is disposed only when it is a different object from the style it was made
			// from.
			if (bckFormatStyle != bckStyleClone)
			{
				bckFormatStyle.Dispose();
			}

			if (bckStyleClone != clientFormatStyle)
			{
				bckStyleClone.Dispose();
			}

			// The caller's clip goes back before the region is disposed, so the Graphics no longer
			// refers to the disposed region.
			g.Clip = oldRegion;
			clipRegion.Dispose();
			clipRegion = null;
		}
 
		[Description("Event fired when a new ButtonBarGroup is selected by either a programmatic modification or user interaction.")]
		public event EventHandler GroupSelected
		{
			add
			{
				// Handlers live in the control's Events list under EventGroupSelected rather than
				// in a delegate field, so no storage is used until someone subscribes.
				Events.AddHandler(EventGroupSelected, value);
			}
			remove
			{
				Events.RemoveHandler(EventGroupSelected, value);
			}
		}

		protected virtual void OnSelectingGroup(GroupCancelEventArgs e)
		{
			// The list returns null when no handler was ever added, so the null check keeps
			// raising the event harmless without subscribers.
			GroupCancelEventHandler eh = (GroupCancelEventHandler)Events[EventSelectingGroup];
			if (eh != null)
			{
				// Handlers get the same args object, so the caller can read any changes they made
				// once this returns.
				eh(this, e);
			}
		}
			
		protected virtual void OnGroupSelected(EventArgs e)
		{
			EventHandler eh = (EventHandler)Events[EventGroupSelected];
			if (eh != null)
			{
				eh(this, e);
			}
		}

        [Description("Event fired when a new ButtonBarItem is about to be selected by either a programmatic modification or user interaction.")]
        public event ItemCancelEventHandler SelectingItem
        {
            add
            {
                Events.AddHandler(EventSelectingItem, value);
            }
            remove
            {
                Events.RemoveHandler(EventSelectingItem, value);
            }
        }

        protected virtual void OnSelectingItem(ItemCancelEventArgs e)
        {
            // Same pattern as the other raisers: look up the combined delegate by key and call it
            // only when present.
            ItemCancelEventHandler eh = (ItemCancelEventHandler)Events[EventSelectingItem];
            if (eh != null)
            {
                eh(this, e);
            }
        }

		[Description("Event fired when a new ButtonBarItem is selected by either a programmatic modification or user interaction.")]
		public event EventHandler ItemSelected
		{
			add
			{
				Events.AddHandler(EventItemSelected, value);
			}
			remove
			{
				Events.RemoveHandler(EventItemSelected, value);
			}
		}

		protected virtual void OnItemSelected(EventArgs e)
		{
			EventHandler eh = (EventHandler)Events[EventItemSelected];
			if (eh != null)
			{
				eh(this, e);
			}
		}

        [Description("Event fired when the user clicks on a ButtonBarItem.")]
        public event ItemEventHandler ItemClick
        {
            add
            {
                Events.AddHandler(EventItemClick, value);
            }
            remove
            {
                Events.RemoveHandler(EventItemClick, value);
            }
        }

        protected virtual void OnItemClick(ItemEventArgs e)
        {
            ItemEventHandler eh = (ItemEventHandler)Events[EventItemClick];
            if (eh != null)
            {
                eh(this, e);
            }
        }

		[Description("Event fired when the user clicks on a ButtonBarGroup.")]
		public event GroupEventHandler GroupClick
		{
			add
			{
				Events.AddHandler(EventGroupClick, value);
			}
			remove
			{
				Events.RemoveHandler(EventGroupClick, value);
			}
		}

		/// <summary>
		/// Raises the GroupClick event.
		/// </summary>
		protected virtual void OnGroupClick(GroupEventArgs e)
		{
			GroupEventHandler eh = (GroupEventHandler)(Events[EventGroupClick]);

			if (eh != null)
			{
				eh(this, e);
			}
		}

		public event DrawButtonBarAreaEventHandler DrawButtonBarArea
		{
			// The key is named EventPaintButtonBarArea while the event is DrawButtonBarArea; both
			// accessors and OnDrawButtonBarArea must use that same key.
			add { Events.AddHandler(EventPaintButtonBarArea, value); }
			remove { Events.RemoveHandler(EventPaintButtonBarArea, value); }
		}

		/// <summary>
		/// Raises the DrawButtonBarArea event.
		/// </summary>
		protected virtual void OnDrawButtonBarArea(DrawButtonBarAreaEventArgs e)
		{
			// The drawing methods read e.Handled after this returns to decide whether to draw the
			// area themselves.
			DrawButtonBarAreaEventHandler eh = (DrawButtonBarAreaEventHandler)Events[EventPaintButtonBarArea];
			if (eh != null)
			{
				eh(this, e);
			}
		}

		[Description("Occurs after a layout is loaded.")]
		public event EventHandler LayoutLoad
		{
			add
			{
				Events.AddHandler(EventLayoutLoad, value);
			}
			remove
			{
				Events.RemoveHandler(EventLayoutLoad, value);
			}
		}

		protected virtual void OnLayoutLoad(EventArgs e)
		{
			EventHandler eh = (EventHandler)Events[EventLayoutLoad];
			if (eh != null)
			{
				eh(this, e);
			}
		}

		[Description("Occurs after the CurrentLayout property has changed.")]
		public event EventHandler CurrentLayoutChanged
		{
			add
			{
				Events.AddHandler(EventCurrentLayoutChanged, value);
			}
			remove
			{
				Events.RemoveHandler(EventCurrentLayoutChanged, value);
			}
		}

		protected virtual void OnCurrentLayoutChanged(EventArgs e)
		{
			EventHandler eh = (EventHandler)Events[EventCurrentLayoutChanged];
			if (eh != null)
			{
				eh(this, e);
			}
		}

		[Description("Occurs before the CurrentLayout property changes")]
		public event CancelEventHandler CurrentLayoutChanging
		{
			add
			{
				Events.AddHandler(EventCurrentLayoutChanging, value);
			}
			remove
			{
				Events.RemoveHandler(EventCurrentLayoutChanging, value);
			}
		}

		protected virtual void OnCurrentLayoutChanging(CancelEventArgs e)
		{
			CancelEventHandler eh = (CancelEventHandler)Events[EventCurrentLayoutChanging];
			if (eh != null)
			{
				eh(this, e);
			}
		}

		/// <summary>
		/// Returns the first item whose Visible is true, or null for a null group or one whose
		/// items are all hidden.
		/// </summary>
		private ButtonBarItem GetFirstVisibleItem(ButtonBarGroup group)
		{
			if (group == null)
			{
				return null;
			}

			foreach (ButtonBarItem btnItem in group.Items)
			{
				if (btnItem.Visible)
				{
					return btnItem;
				}
			}

			return null;
		}

		/// <summary>
		/// Walks from the end, so it returns the highest-index visible item, or null when none is
		/// visible.
		/// </summary>
		private ButtonBarItem GetLastVisibleItem(ButtonBarGroup group)
		{
			if (group == null)
			{
				return null;
			}

			for (int i = group.Items.Count - 1; i >= 0; i--)
			{
				ButtonBarItem item = group.Items[i];

				if (item.Visible)
				{
					return item;
				}
			}

			return null;
		}

		/// <summary>
		/// Scans bj forward from the item after itemIndex. For example, with itemIndex 2, item 3
		/// hidden and item 4 visible, it returns item 4; an itemIndex of -1 starts at item 0, and
		/// the last index yields null.
		/// </summary>
		private ButtonBarItem GetNextVisibleItem(int itemIndex)
		{
			ButtonBarGroup group = bj;

			if (group == null)
			{
				return null;
			}

			for (int i = itemIndex + 1; i < group.Items.Count; i++)
			{
				ButtonBarItem item = group.Items[i];

				if (item.Visible)
				{
					return item;
				}
			}

			return null;
		}

		/// <summary>
		/// Scans bj backward from itemIndex - 1, so itemIndex 0 yields null; itemIndex must not
		/// exceed Items.Count or the first lookup is out of range.
		/// </summary>
		private ButtonBarItem GetPrevVisibleItem(int itemIndex)
		{
			ButtonBarGroup group = bj;

			if (group == null)
			{
				return null;
			}

			for (int i = itemIndex - 1; i >= 0; i--)
			{
				ButtonBarItem item = group.Items[i];

				if (item.Visible)
				{
					return item;
				}
			}

			return null;
		}

		/// <summary>
		/// Sets ec and ef from the layout of bj along the current orientation: ec depends on
		/// whether the first visible item is already in view at bb, and ef on whether the last one
		/// extends past _baseRectangle.
		/// </summary>
		private void MakeScrollButtonsState()
		{
			ButtonBarItem _firsItem = GetFirstVisibleItem(bj);
			ButtonBarItem _lastItem = GetLastVisibleItem(bj);

			if (_buttonBarOrientation == ButtonBarOrientation.Vertical)
			{
				// An area with no height leaves nothing to scroll, so both are turned off.
				if (_baseRectangle.Height <= 0)
				{
					ec.SetState(false);
					ef.SetState(false);
					return;
				}

				// ec is off when bb or a visible item is missing, or when bb is the first visible
				// item by LayoutIndex and its top is already inside the area.
				if ((bb == null) || (_firsItem == null) || 
					((bb.LayoutIndex == _firsItem.LayoutIndex) && (bb.ItemBounds.Top >= _baseRectangle.Top)))
				{
					ec.SetState(false);
				}  
				else
				{
					ec.SetState(true);
				}

				if (bj != null && _lastItem != null)
				{
					if (bj.View == ButtonBarView.LargeIcons)
					{
						if (bb == null)
						{
							ef.SetState(false);
							return;
						}

						// Large icons are measured by the bottom of the last item's text; for
						// example, Bottom 300 and TextRect.Bottom 320 turn ef on unless bb is
						// already that last item.
						if (_lastItem.TextRect.Bottom <= _baseRectangle.Bottom ||
							(bb.LayoutIndex == _lastItem.LayoutIndex))
						{
							ef.SetState(false);
							return;
						}
                        ef.SetState(true);
					} 
					else
					{
						// Other views measure the bottom of the last item's ItemBounds instead.
						if (_lastItem.ItemBounds.Bottom <= _baseRectangle.Bottom)
						{
							ef.SetState(false);
							return;
						}
						ef.SetState(true);
					}
				}
				else
				{
					ef.SetState(false);
				}
			} 
			else
			{
				if (_baseRectangle.Width <= 0)
				{
					ec.SetState(false);
					ef.SetState(false);
					return;
				}

				if ((bb == null) || (_firsItem == null) || 
					(bb.LayoutIndex == _firsItem.LayoutIndex) && 
					(bb.ItemBounds.Left >= _baseRectangle.Left))
				{
					ec.SetState(false);
				}  
				else
				{
					ec.SetState(true);
				}

				if (bj != null && bj.Items.Count > 0)
				{
					ButtonBarItem _lastItem2 = GetLastVisibleItem(bj);

					if (_lastItem2 != null)
					{
						// The last item counts as in view with up to 10 pixels of slack: a right
						// edge of 290 against Right 300 gives 300 <= 300, so ef is off.
						if (_lastItem2.ItemBounds.Right + 10 <= _baseRectangle.Right || 
							(bb == _lastItem2))
						{
							ef.SetState(false);
						}
						else
						{
							if (bb == null)
							{
								ef.SetState(false);
							}
							else
							{
								// ef stays off when the last item shares bb's left edge, meaning
								// bb already sits in the last column.
								if (_lastItem2.ItemBounds.Left != bb.ItemBounds.Left)
								{
									ef.SetState(true);
								}
								else
								{
									ef.SetState(false);
								}
							}
						}
					}
					
					else
					{
						ef.SetState(false);
					}
				} 
				else
				{
					ef.SetState(false);
				}
			}
		}

		/// <summary>
		/// Does nothing when the style already matches; Office2003 maps to the Office2003 bar style
		/// and any other value to Office2000.
		/// </summary>
		private void ApplyVisualStyle(ButtonBarFormatStyle formatStyle, VisualStyle style)
		{
			if (formatStyle.VisualStyle != style)
			{
				if (style == VisualStyle.Office2003)
				{
					formatStyle.ApplyButtonBarStyle(ButtonBarStyle.Office2003);
					return;
				}
				formatStyle.ApplyButtonBarStyle(ButtonBarStyle.Office2000);
			}
		}

		internal void ApplyThemeStyle(ThemedArea area)
		{
			// A border change only triggers the location update and returns, leaving every format
			// style untouched.
			if (area == ThemedArea.Border)
			{
				this.OnMouseDownItemLocationChanged();
				return;
			}

			VisualStyle style = this.GetVisualStyle(area);

			switch (area)
			{
				case ThemedArea.Background:
				{
					ApplyVisualStyle(GroupsBackgroundFormatStyle, style);

					break;
				}
				case ThemedArea.Groups:
				{
					ApplyVisualStyle(GroupsFormatStyle, style);
					ApplyVisualStyle(HoverGroupFormatStyle, style);
					this.OnMouseDownItemLocationChanged();
					break;
				}
				case ThemedArea.Items:
				{
					ApplyVisualStyle(HoverItemFormatStyle, style);
					ApplyVisualStyle(SelectedItemFormatStyle, style);
					ApplyVisualStyle(ItemsFormatStyle, style);
					break;
				}
				case ThemedArea.Border:
				{
					this.OnMouseDownItemLocationChanged();
					break;
				}
			}
		}

		/// <summary>
		/// Reads the per-area style from VisualStyleAreas and falls back to the control's
		/// VisualStyle when the area is Default or not listed; for example, GroupsStyle Default
		/// with VisualStyle Office2003 yields Office2003.
		/// </summary>
		internal VisualStyle GetVisualStyle(ThemedArea area)
		{
			VisualStyle style = VisualStyle.Default;

			switch (area)
			{
				case ThemedArea.Background:
				{
					style = VisualStyleAreas.BackgroundStyle;
					break;
				}
				case ThemedArea.Border:
				{
					style = VisualStyleAreas.ControlBorderStyle;
					break;
				}
				case ThemedArea.Groups:
				{
					style = VisualStyleAreas.GroupsStyle;
					break;
				}
				case ThemedArea.Items:
				{
					style = VisualStyleAreas.ItemsStyle;
					break;
				}
			}

			if (style == VisualStyle.Default)
			{
				style = this.VisualStyle;
			}

			return style;
		}

		/// <summary>
		/// Paints background and border, and with paintEvent true also the group content between
		/// them. The border is drawn again at the end so it sits on top of the content. The client
		/// format style it gets is disposed before returning.
		/// </summary>
		private void OnDrawBackground(Graphics g, Rectangle rectangle,
			bool paintEvent)
		{
			ButtonBarFormatStyle clientFormatStyle = GetClientFormatStyle();
			Rectangle borderRect = this.ClientRectangle;
			VisualStyle style = this.GetVisualStyle(ThemedArea.Background);

			if (this.ShouldPaintThemedArea(ThemedArea.Background))
			{
				// The theme renderer is built once from the first four images of ed and reused on
				// later paints.
				if (bv == null)
				{
					bv = new ThemeRenderer(ed.Images[0], ed.Images[1], ed.Images[2], ed.Images[3]);
				}
				float angle = 0.0f;

				if (_buttonBarOrientation == ButtonBarOrientation.Horizontal)
				{
					// Horizontal bars rotate the gradient to 90 degrees so it runs along the bar.
					angle = 90.0f;
				}
				Brush brush = bv.GetBrush(this.ClientRectangle, style, angle);
				if (brush != null)
				{
					g.FillRectangle(brush, rectangle);					
					brush.Dispose();
					brush = null;
				}

			}
			else
			{
				ButtonBarFormatStyle headStyleClone = new ButtonBarFormatStyle(this.GroupsBackgroundFormatStyle);
				Brush brush = headStyleClone.GetBackBrush(this.ClientRectangle);
				if (brush != null)
				{
					g.FillRectangle(brush, rectangle);
					headStyleClone.Dispose();
				}
			}

			ez = borderRect;

			BorderFrameStyle style1 = BorderFrameStyle.Default;

			if (this.ShouldPaintThemedArea(ThemedArea.Border) && RealBorderStyle != Janus.Windows.ButtonBar.BorderStyle.None)
			{
				if (bv == null)
				{
					bv = new ThemeRenderer(ed.Images[0], ed.Images[1], ed.Images[2], ed.Images[3]);
				}

				// A themed border takes one pixel on each side, so the inner rectangle shrinks by
				// 1.
				borderRect.Inflate(-1, -1);
			}
			else
			{
				if (RealBorderStyle == Janus.Windows.ButtonBar.BorderStyle.Standard)
				{
					style1 = BorderFrameStyle.Standard;
				}
				else if (RealBorderStyle == Janus.Windows.ButtonBar.BorderStyle.Flat)
				{
					style1 = BorderFrameStyle.Flat;
				}
				if (RealBorderStyle != Janus.Windows.ButtonBar.BorderStyle.None)
				{
					_backColor.ForeColor = this.BackColor;
					_backColor.ForeColor2 = this.FlatBorderColor;
					// DrawFrame returns the rectangle left inside the frame, which becomes the new
					// ez.
					borderRect = _backColor.DrawFrame(g, _backColor, base.ClientRectangle, style1);
				}
			}

			ez = borderRect;

			if (paintEvent)
			{
				// Runs only while a8 is false and then sets it, so later paints skip this step
				// until a8 is cleared again; a7 works the same way for the next step.
				if (!a8)
				{
					OnDrawBackground(g, clientFormatStyle);
					a8 = true;
				}

				if (!a7)
				{
					this.OnDrawGroupBackground(g, this.bj, clientFormatStyle);
					a7 = true;
				}

				// A group whose Container is true gets no item background pass here.
				if ((bj != null) && (!this.bj.Container))
				{
					this.OnDrawGroupBackground(g, rectangle, clientFormatStyle);
				}

				OnDrawGroups(g, rectangle, clientFormatStyle);
			}

			// Restarts from the full client rectangle so the final border is drawn at the control
			// edge.
			borderRect = this.ClientRectangle;

			ez = borderRect;

			if (this.ShouldPaintThemedArea(ThemedArea.Border) && RealBorderStyle != Janus.Windows.ButtonBar.BorderStyle.None)
			{
				// Office2003 builds and disposes its own pen from FormBackSideLineEnd; other
				// styles use the renderer's BorderPen.
				if (GetVisualStyle(ThemedArea.Border) == VisualStyle.Office2003)
				{
					Pen pen = new Pen(bv.FormBackSideLineEnd);
					borderRect = PaintHelper.DrawBorder(g, pen, borderRect);
					pen.Dispose();
					pen = null;
				}
				else
				{
					borderRect = PaintHelper.DrawBorder(g, bv.BorderPen(), borderRect);
				}

			}
			else if (RealBorderStyle != Janus.Windows.ButtonBar.BorderStyle.None)
			{
				_backColor.ForeColor = this.BackColor;
				_backColor.ForeColor2 = this.FlatBorderColor;
				borderRect = _backColor.DrawFrame(g, _backColor, base.ClientRectangle, style1);
			}

			ez = borderRect;

			clientFormatStyle.Dispose();
		}

		protected override void OnSystemColorsChanged(EventArgs e)
		{
			// Styles that draw on system colors are reapplied with their current bar style so new
			// system colors take effect, then the control and its children repaint.
			base.OnSystemColorsChanged(e);

			HoverGroupFormatStyle.ApplyButtonBarStyle(ck.ButtonBarStyle);
			HoverItemFormatStyle.ApplyButtonBarStyle(HoverItemFormatStyle.ButtonBarStyle);
			SelectedItemFormatStyle.ApplyButtonBarStyle(SelectedItemFormatStyle.ButtonBarStyle);
			Invalidate(true);
		}

		/// <summary>
		/// Draws one item's button background, image and, when drawText is set, its text. The mouse
		/// state picks the style: Hot layers ci, Selected layers cj, and HotSelected keeps the cj
		/// layer. The renderer depends on theming and the Items visual style.
		/// </summary>
		private void OnDrawItem(Graphics g, ButtonBarItem item,
			ButtonBarFormatStyle inheritStyle, bool drawText)
		{
			bool highlighted = false;
			bool selected = false;
			bool hot = false;
			bool themed = ShouldPaintThemedArea(ThemedArea.Items);
			bool enabled = item.Enabled && base.Enabled && bj.Enabled;
			VisualStyle style = GetVisualStyle(ThemedArea.Items);
			GroupAppearance appearance = GroupAppearance.Flat;
			Rectangle itemRect = item.ItemBounds;
			Rectangle imageRect = itemRect;

			// FullItem uses the laid-out ImageRect; otherwise the image fills the item inset by 2
			// pixels, so a 40x40 item at (10,10) gives (12,12,36,36).
			if (selectionArea == SelectionArea.FullItem)
			{
				imageRect = item.ImageRect;
			}
			else
			{
				imageRect.Inflate(-2, -2);
			}

			ButtonBarFormatStyle itemStyle = inheritStyle;

			if (item.MouseState == ItemHoverState.Hot)
			{
				itemStyle = inheritStyle.Clone(ci);
				hot = true;
				highlighted = true;
			}
			else if (item.MouseState == ItemHoverState.Selected)
			{
				itemStyle = inheritStyle.Clone(cj);
				selected = true;
			}
			else if (item.MouseState == ItemHoverState.HotSelected)
			{
				// Both layers are built, but only the selected one is kept; the hot clone is
				// disposed when it is a separate object.
				ButtonBarFormatStyle hotStyle = inheritStyle.Clone(ci);
				itemStyle = inheritStyle.Clone(cj);
				if (itemStyle != hotStyle)
				{
					hotStyle.Dispose();
				}
				selected = true;
				hot = true;
				highlighted = true;
			}

			if (selected || highlighted)
			{
				if (_itemAppearance == ItemAppearance.PopUp)
				{
					appearance = GroupAppearance.PopUp;
				}
			}

			if (!themed)
			{
				// Without an item back color, the groups' back color and FlatBorderColor feed the
				// button colors; if the base color is still empty, the control's BackColor is
				// used.
				if (itemStyle.BackColor.IsEmpty)
				{
					_backColor.ForeColor = GroupsBackgroundFormatStyle.BackColor;
					_backColor.ForeColor2 = FlatBorderColor;
				}
				else
				{
					_backColor.ForeColor = itemStyle.BackColor;
					_backColor.ForeColor2 = SystemColors.Highlight;
				}

				if (_backColor.GetBaseColor().IsEmpty)
				{
					_backColor.ForeColor = this.BackColor;
					_backColor.ForeColor2 = FlatBorderColor;
				}

				_backColor.DrawButton(g, itemRect, selected, hot, appearance, itemStyle);
			}
			else if (style == VisualStyle.Office2003)
			{
				// Office2003 paints no background for an idle item, only for selected or
				// highlighted ones.
				if (selected || highlighted)
				{
					if (bv == null)
					{
						bv = new ThemeRenderer(ed.Images[0], ed.Images[1], ed.Images[2], ed.Images[3]);
					}
					bv.DrawItemBackground(g, itemRect, selected, highlighted);
				}
			}
			else
			{
				ButtonPainter.DrawButton(g, itemRect, selected, highlighted, enabled, cd);
			}

			if (highlighted)
			{
				if (_itemAppearance == ItemAppearance.PopUp || themed)
				{
					// Highlighted items nudge the image by one pixel, giving a pressed look;
					// (12,12) becomes (13,13).
					imageRect.Offset(1, 1);
				}
			}

			Image image = GetItemImage(item);

			// A selected, enabled item with _useHotImage draws the image without the image index
			// or enabled state.
			if (selected && enabled && _useHotImage)
			{
				PaintHelper.DrawImage(g, item.Icon, image, imageRect);
			}
			else
			{
				int imageIndex = GetImageIndex(item);
				PaintHelper.DrawImage(g, item.Icon, image, imageIndex, ex, enabled, imageRect, inheritStyle.BackColor);
			}

			if (drawText)
			{
				OnDrawText(g, item, itemStyle, style);
			}

			// Only a clone made in this method is disposed; inheritStyle belongs to the caller.
			if (itemStyle != inheritStyle)
			{
				itemStyle.Dispose();
			}
		}

		/// <summary>
		/// Draws a group's text centered vertically. A disabled group is drawn through DrawString,
		/// offset one pixel, with the style's BackColor. The method disposes the StringFormat it
		/// receives, so callers must not use it afterwards.
		/// </summary>
		private void OnDrawGroupText(Graphics g, ButtonBarGroup group,
			Rectangle textRect, StringFormat textFormat, ButtonBarFormatStyle groupFormatStyle)
		{
			textFormat.LineAlignment = StringAlignment.Center;

			Font drawFont = groupFormatStyle.GetFont(this.Font);

			if (!group.Enabled)
			{
				textRect.Offset(1, 1);
				bool office2003Style = false;
				if (_groupAppereance == GroupAppearance.Flat)
				{
					office2003Style = true;
				}

				DrawString(g, groupFormatStyle.BackColor, 
					group.Text, drawFont, textFormat, textRect, office2003Style, 
					groupFormatStyle.ForeColorAlphaMode);
			}
			else
			{
				// A style with no ForeBrush draws no text at all.
				if (groupFormatStyle.ForeBrush != null)
					g.DrawString(group.Text, drawFont, groupFormatStyle.ForeBrush, textRect, textFormat);
			}

			textFormat.Dispose();
			textFormat = null;
		}

		/// <summary>
		/// Draws an item's text in TextRect, centered and cut with an ellipsis. The item is treated
		/// as disabled if the item, the control or bj is disabled.
		/// </summary>
		private void OnDrawText(Graphics g, ButtonBarItem item,
			ButtonBarFormatStyle inheritStyle, VisualStyle style)
		{
			bool office2003Style = false;

			if ((_itemAppearance == ItemAppearance.Flat) || (style == VisualStyle.Office2003))
			{
				office2003Style = true;
			}

			Rectangle textRect = item.TextRect;

			StringFormat textFormat = new StringFormat();
			Font drawFont = inheritStyle.GetFont(this.Font);
			textFormat.Alignment = StringAlignment.Center;
			textFormat.Trimming = StringTrimming.EllipsisCharacter;
			// LineLimit shows only whole lines, so a partly fitting last line is dropped rather
			// than clipped.
			textFormat.FormatFlags |= StringFormatFlags.LineLimit;
			textFormat.FormatFlags |= StringFormatFlags.FitBlackBox;

			if (!item.Enabled || !this.Enabled || !bj.Enabled)
			{
				// Disabled text moves one pixel down and right and uses GrayText instead of the
				// style's brush.
				textRect.Offset(1, 1);

				this.DrawString(g, System.Drawing.SystemColors.GrayText, item.Text, drawFont, textFormat, textRect, office2003Style, inheritStyle.ForeColorAlphaMode);
			}
			else
			{
				if (inheritStyle.ForeBrush != null)
					g.DrawString(item.Text, drawFont, inheritStyle.ForeBrush, textRect, textFormat);
			}

			// The StringFormat was created here, so it is disposed here.
			textFormat.Dispose();
			textFormat = null;
		}
	}
}
