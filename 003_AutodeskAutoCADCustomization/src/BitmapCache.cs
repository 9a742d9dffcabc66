using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.AutoCAD.Internal;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Customization;
using Autodesk.AutoCAD.Windows;
using Autodesk.AutoCAD.EditorInput;

namespace Autodesk.AutoCAD.Customization
{
	public class BitmapCache
	{
		static private Bitmap m_icon_not_found = null;
		static private ArrayList m_imageCache = new ArrayList();
		static private Hashtable m_resourceIndices = new Hashtable(new Util.CaseInsensitiveComparer());
		static private ArrayList m_resourceIds = new ArrayList();
		static private ImageList m_ImageList = new ImageList();

		static internal ImageList ImageList
		{
			get
			{
				RebuildImageList();
				return m_ImageList;
			}
		}

		static internal System.Collections.ArrayList ResourceIds
		{
			get { return m_resourceIds; }
		}

		static internal void RebuildImageList()
		{
			// The list is rebuilt only when its count differs from the cache, so a same-count
			// change (such as a size switch) is not picked up here; Clear empties the list and
			// forces the next rebuild.
			if (m_ImageList.Images.Count != m_imageCache.Count)
			{
				m_ImageList.Images.Clear();
				// Size is reset before re-adding because ImageList scales every image it holds to
				// ImageSize, and setting it here makes the whole list follow the current
				// small/large mode.
				m_ImageList.ImageSize = MainForm.IsUsingSmallImage ? new System.Drawing.Size(16, 16) : new System.Drawing.Size(32, 32);
				foreach (Bitmap bmp in m_imageCache)
				{
					AddImageToImageList(bmp, -1);
				}
			}
		}

		static private void AddImageToImageList(Bitmap bmp, int index)
		{
			if (bmp == null)
				return;
			// Small/Large image size change
			if (m_ImageList.Images.Empty)
				m_ImageList.ImageSize = MainForm.IsUsingSmallImage ? new System.Drawing.Size(16, 16) : new System.Drawing.Size(32, 32);
			// An image already at list size is stored as is; any other size gets a resized copy,
			// so a 32x32 source shown in small mode becomes a 16x16 bitmap.
			if (bmp.Size == m_ImageList.ImageSize)
			{
				// An index outside the list (including -1) means append; a valid index replaces
				// that slot in place.
				if (index < 0 || index >= m_ImageList.Images.Count)
					m_ImageList.Images.Add(bmp);
				else
					m_ImageList.Images[index] = bmp;
			}
			else
			{
				Bitmap x = new Bitmap(bmp, m_ImageList.ImageSize);
				if (index < 0 || index >= m_ImageList.Images.Count)
					m_ImageList.Images.Add(x);
				else
					m_ImageList.Images[index] = x;
			}
		}

		/// <summary>
		/// Checks to see if the given resource id has already been added.
		/// </summary>
		/// <param name="resourceId">Resource ID to check</param>
		/// <returns>True if resource id is valid</returns>
		static public bool isValidResourceId(string resourceId)
		{
			// True here means the id is non-empty, not that it is empty.
			bool emptyId = !String.IsNullOrEmpty(resourceId);
			// Despite the name, true means the id is already registered, so this method returns
			// true only for known ids.
			bool dupId = emptyId && m_resourceIndices.ContainsKey(resourceId);
			return dupId;
		}

		/// <summary>
		/// Get index to given resource id.
		/// </summary>
		/// <param name="resourceId">Id of image resource.</param>
		static public int resourceIndex(string resourceId)
		{
			if (!isValidResourceId(resourceId))
			{
				return -1;
			}
			else
			{
				// The stored value is the position in m_resourceIds at the time of adding, which
				// is also the intended position in m_imageCache and the image list.
				return (int)m_resourceIndices[resourceId];
			}
		}

		/// <summary>
		/// Removes all images.
		/// </summary>
		static public void Clear()
		{
			m_imageCache.Clear();
			m_resourceIndices.Clear();
			m_resourceIds.Clear();
			m_ImageList.Images.Clear();
		}

		/// <summary>
		/// Sets image file to use for images not found.
		/// </summary>
		/// <param name="bitmap">Image to replace default not found image</param>
		static public void SetNotFound(Bitmap bitmap)
		{
			// Reading Width makes a null bitmap throw here rather than later when the not-found
			// image is handed out.
			int w = bitmap.Width;
			m_icon_not_found = bitmap;
		}

		/// <summary>
		/// Determines if we have a given a resource id
		/// </summary>
		/// <param name="resourceId">Resource Id to check</param>
		/// <returns>True if this resource is already referenced.</returns>
		static public bool HasResourceId(string resourceId)
		{
			return m_resourceIndices.ContainsKey(resourceId);
		}

		/// <summary>
		/// Adds a resource id for future reference in UpdateDisplay
		/// </summary>
		/// <param name="resourceId">Resource Id to add</param>
		static public void AddResourceId(string resourceId)
		{
			if (!HasResourceId(resourceId))
			{
				// The index is taken before the id is appended, so the first id maps to 0, the
				// second to 1, and so on.
				m_resourceIndices.Add(resourceId, m_resourceIds.Count);
				m_resourceIds.Add(resourceId);
			}
		}

		/// <summary>
		/// Removes the resource id
		/// </summary>
		/// <param name="resourceId">Resource Id to remove</param>
		/// <remarks>Removing the last remaining resource will not remove the Image</remarks>
		static public void RemoveResourceId(string resourceId)
		{
			if (HasResourceId(resourceId))
			{
				m_resourceIndices.Remove(resourceId);
				// The list entry is matched ignoring case, as the hashtable compares.
				for (int k = 0; k < m_resourceIds.Count; k++)
				{
					if (String.Compare((string)m_resourceIds[k], resourceId, true) == 0)
					{
						m_resourceIds.RemoveAt(k);
						break;
					}
				}
			}
		}

		/// <summary>
		/// Adds a bitmap and a resource id. If the resource id is a duplicate, the bitmap
		/// is replaced by the new one.
		/// </summary>
		/// <param name="bitmap">Bitmap image to add</param>
		/// <param name="resourceId">Resource Id of the image</param>
		static public void AddImage(Bitmap bitmap, string resourceId)
		{
			if (!HasResourceId(resourceId))
			{
				AddResourceId(resourceId);
				m_imageCache.Add(bitmap);
				// size correction
				System.Drawing.Bitmap xAImage = BitmapManipulator.MakeTransparentBitmapCopy(bitmap, m_ImageList.ImageSize);
				AddImageToImageList(xAImage, -1);
			}
			else
				ReloadImage(bitmap, resourceId);
		}

		/// <summary>
		/// This splits any bitmap into multiple bitmaps for button images.
		/// Primarily used for the old RC2 interface customization
		/// </summary>
		/// <param name="strip">Image Strip to Add</param>
		static public void AddImageStrip(Bitmap strip)
		{
			ImageList images = new ImageList();
			// Each tile is square with the strip height as side, so a 160x16 strip yields ten
			// 16x16 images.
			images.ImageSize = new System.Drawing.Size(strip.Height, strip.Height);
			images.Images.AddStrip((System.Drawing.Image)strip);
			// Each strip image takes the next id registered without an image; one beyond those ids
			// gets an empty id slot, so later ids keep their positions in the cache and image list.
			foreach (Bitmap b in images.Images)
			{
				if (m_imageCache.Count >= m_resourceIds.Count)
					m_resourceIds.Add(null);
				m_imageCache.Add(b);
				AddImageToImageList(b, -1);
			}
		}

		/// <summary>
		/// Removes image resource based on id passed. This does not compress image resource list.
		/// </summary>
		/// <param name="resourceId">Resource Id of the image to remove</param>
		static public void RemoveImage(string resourceId)
		{
			if (!HasResourceId(resourceId))
				return;
			// The index is read before the id is removed, because resourceIndex returns -1 once
			// the id is gone.
			int i = resourceIndex(resourceId);
			// Later entries shift down by one in the cache and image list, and indices stored for
			// the ids after it are lowered to match (a strip image's empty slot has no index).
			m_imageCache.RemoveAt(i);
			RemoveResourceId(resourceId);
			m_ImageList.Images.RemoveAt(i);
			for (int k = i; k < m_resourceIds.Count; k++)
				if (m_resourceIds[k] != null)
					m_resourceIndices[m_resourceIds[k]] = k;
		}

		/// <summary>
		/// Transfers an image from one id to another.  This typical occurs when 
		/// an internal id is used such as "PASSTHROUGH" since it can be immediately 
		/// replaced by a file based RESOURCE_ID.
		/// </summary>
		/// <param name="idFrom">Resource Id of the image to replace</param>
		/// <param name="idTo">Resource Id of the image if the file was already loaded</param>
		static internal bool TransferImage(string idFrom, string idTo)
		{
			// Compare is case-sensitive here, while id lookups ignore case.
			if (string.Compare(idFrom, idTo) == 0)
				return true;
			if (!HasResourceId(idFrom))
				return false;
			int i = resourceIndex(idFrom);
			// The bitmap is captured before RemoveImage drops it from the cache.
			Bitmap t = m_imageCache[i] as Bitmap;
			RemoveImage(idFrom);
			AddImage(t, idTo);
			ButtonControl.Instance.SetImageList(ImageList, ResourceIds);
			ButtonControl.Instance.SetNewImage(idTo);
			return true;
		}


		/// <summary>
		/// Reload a current image with a new image.
		/// </summary>
		/// <param name="bitmap">Bitmap image to replace existing</param>
		/// <param name="resourceId">Resource Id of the image to replace</param>
		static private void ReloadImage(Bitmap bitmap, string resourceId)
		{
			if (m_resourceIndices.ContainsKey(resourceId))
			{
				int i = resourceIndex(resourceId);
				m_imageCache[i] = bitmap;
				AddImageToImageList(bitmap, i);
			}
		}

		/// <summary>
		/// Gets image based on resource name. The default image is always returned
		/// if id is not found.
		/// </summary>
		/// <param name="resourceId">Resource Id of the image to retrieve</param>
		/// <param name="small">Should small image be used</param>
		/// <param name="return_null">Don't return default value</param>
		static public Bitmap GetImage(string resourceId, bool small, bool return_null)
		{
			if (String.IsNullOrEmpty(resourceId))
				return return_null ? null : m_icon_not_found;

			if (!m_resourceIndices.ContainsKey(resourceId))
			{
				// An unknown file-type id gets one chance to be loaded, which may register it,
				// before the lookup is retried.
				if (MenuPackage.GetImageType(resourceId) == MenuPackage.ImageType.File)
				{
					Utils.TransferBitmap(resourceId);
				}
			}
			if (m_resourceIndices.ContainsKey(resourceId))
			{
				int i = resourceIndex(resourceId);
				// The range check guards against stored indices that no longer match the cache
				// after removals.
				if (i >= 0 && i < m_imageCache.Count)
					return (Bitmap)m_imageCache[i];
			}
			return return_null ? null : m_icon_not_found;
		}

		/// <summary>
		/// Gets image given the Large and Small resource names. If Large is valid,
		/// it's returned. Then Small only if it's valid. Otherwise,	
		/// the default image is returned.
		/// </summary>
		/// <param name="resourceIdSmall">Resource Id of the small image</param>
		/// <param name="resourceIdLarge">Resource Id of the large image</param>
		/// <param name="small">Should small image be used</param>
		static public Bitmap GetImage(string resourceIdSmall, string resourceIdLarge, bool small)
		{
			// Only ids already registered are tried; unregistered ids fall to the not-found image
			// without the file-loading attempt of the other overload.
			if (isValidResourceId(resourceIdLarge))
				return GetImage(resourceIdLarge, small, false);
			if (isValidResourceId(resourceIdSmall))
				return GetImage(resourceIdSmall, small, false);
			return m_icon_not_found;
		}
		/// <summary>
		/// Performs the actual loading of the image file.
		/// </summary>
		/// <param name="path">Path and filename of the file image file to load</param>
		/// <param name="small">16x16 Small image</param>
		/// <returns></returns>
		static public bool LoadImageFromPath(string path, bool small)
		{
			if (path == null || path.Length == 0) return false;
			// Package references are handled separately and keyed by their undecorated name, not
			// the full path.
			if (MenuPackage.GetImageType(path) == MenuPackage.ImageType.Package)
				return LoadImageFromPackage(path);
			// if we don't have this resource already, we'll add it
			if (!HasResourceId(path))
			{
				// A file that cannot be read as an image makes the method return false.
				try
				{
					System.Drawing.Bitmap bitmap = new Bitmap(path);
					AddImage(bitmap, path);

				}
				catch
				{
					return false;
				}
			}
			else
				// we alreay have this image so we'll just reload it
			{
				try
				{
					System.Drawing.Bitmap bitmap = new Bitmap(path);
					ReloadImage(bitmap, path);
				}
				catch
				{
				}
			}

			// Reading ImageList rebuilds it if its count has drifted from the cache before it is
			// handed to the button control.
			ButtonControl.Instance.SetImageList(ImageList, ResourceIds);
			ButtonControl.Instance.SetNewImage(path);

			return true;
		}

		static public bool LoadImageFromPackage(string packageImage)
		{
			if ((packageImage == null) || (packageImage.Length == 0) || (MenuPackage.GetImageType(packageImage) != MenuPackage.ImageType.Package))
				return false;
			string packageResource = MainForm.unDecoratedName(packageImage);
			// The package path is everything before the last backslash; an id without a backslash
			// makes LastIndexOf return -1 and Remove throw.
			string path = packageImage.Remove(packageImage.LastIndexOf('\\'));
			Bitmap unknown = MenuPackage.GetBitmapFromPackage(path, packageResource);
			if (unknown == null) return false;
			if (!HasResourceId(packageResource))
			{
				AddImage(unknown, packageResource);
			}
			else
			{
				ReloadImage(unknown, packageResource);
			}
			ButtonControl.Instance.SetImageList(ImageList, ResourceIds);
			ButtonControl.Instance.SetNewImage(packageResource);
			return true;
		}
	}
}
