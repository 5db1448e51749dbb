using System;
using ESRI.ArcGIS.ADF.Web.DataSources;
using ESRI.ArcGIS.ADF.Web.UI.WebControls;
using ESRI.ArcGIS.ADF.Web.Geometry;
using ESRI.ArcGIS.ADF.Web.DataSources.ArcGISServer;
using ESRI.ArcGIS.ADF.Web;
using System.IO;

public abstract class PreviewImageHelper
{
  /// <summary>
  /// Create a preview image for a new site with existing resource.
  /// </summary>
  /// <param name="resourceItem"></param>
  /// <returns>True/False if success</returns>
  public static bool CreatePreviewImageForNewSite(MapResourceItem resourceItem, ISite site, Envelope customExtent)
  {
    bool created = false;
    MapResourceManager tempManager = new MapResourceManager();
    try
    {
      // Add resource item to resource manager
      tempManager.ResourceItems.Add(resourceItem);

      tempManager.CreateResource(resourceItem);
      tempManager.CreateResources();

      // Initialize
      tempManager.Initialize();

      IMapResource res = (IMapResource)resourceItem.Resource;
      Envelope extent = null;
      MapImage mapImage = null;

      if (customExtent != null)
        extent = customExtent;
      else if (res.MapInformation.DefaultExtent != null)
        extent = res.MapInformation.DefaultExtent;
      else if (res.MapInformation.FullExtent != null)
        extent = res.MapInformation.FullExtent;

      ImageDescriptor imgDescriptor = new ImageDescriptor(ImageFormat.Png, 150, 135);
      imgDescriptor.TransparentBackground = false;
      imgDescriptor.TransparentColor = System.Drawing.Color.Transparent;

      if (extent != null)
      {
        if (res.SupportsFunctionality(typeof(IMapFunctionality)))
        {
          IMapFunctionality mapFunctionality = (IMapFunctionality)res.CreateFunctionality(typeof(IMapFunctionality), "whatever");
          if (mapFunctionality == null)
          {
            return false;
          }

          if (mapFunctionality.Supports("DrawExtent"))
          {
            mapFunctionality.DisplaySettings.ImageDescriptor = imgDescriptor;
            mapImage = mapFunctionality.DrawExtent(extent);
          }
          else if (res.SupportsFunctionality(typeof(ITileFunctionality)))
          {
            ITileFunctionality tileFunctionality = (ITileFunctionality)res.CreateFunctionality(typeof(ITileFunctionality), "omap_tile");
            if (tileFunctionality == null)
            {
              return false;
            }

            if (res.MapInformation.TileCacheInfo != null)
            {
              mapImage = DrawFromTiles(tileFunctionality, resourceItem.Name, extent, imgDescriptor, 0, res.MapInformation.TileCacheInfo);
            }
          }
        }

        WindowsVistaImpersonation impersonation = new WindowsVistaImpersonation();
        impersonation.Impersonate();
        try
        {
          //Create preview path if it does not exist
          string PreviewPath = AppSettings.AppImagesPhyPath;
          System.Security.Permissions.FileIOPermissionAccess access =
            System.Security.Permissions.FileIOPermissionAccess.Write;
          System.Security.Permissions.FileIOPermission accessPermission =
            new System.Security.Permissions.FileIOPermission(access, PreviewPath);
          accessPermission.Demand();
          
          if (!Directory.Exists(PreviewPath))
          {
            Directory.CreateDirectory(PreviewPath);
          }

          // Save the preview image to file
		      string siteName = (site.Name).Replace("/", "_");
          string imagePath = string.Format("{0}\\{1}_{2}_{3}.png", 
			        AppSettings.AppImagesPhyPath, 
              site.Host, site.Port,
              siteName);
          // Add file path demand to security check
		      accessPermission = new System.Security.Permissions.FileIOPermission(access, imagePath);
          accessPermission.Demand();

          // the image saves through GDI+, which takes the path as it is: its folder separator made this platform's
          mapImage.GetImage().Save(imagePath.Replace('\\', Path.DirectorySeparatorChar));
          created = true;
        }
        finally
        {
          impersonation.UndoImpersonation();
        }
      }
    }
    catch
    {
      // Image not created.
    }
    finally
    {
      tempManager.Dispose();
    }

    return created;
  }

  /// <summary>
  /// Updates the preview image on a copied site. The only change is its new name
  /// </summary>
  /// <param name="oldSite"></param>
  /// <param name="newSiteName"></param>
  public static void UpdatePreviewImageForCopiedSite(ISite oldSite, string newSiteName)
  {
    // Do not use Backslash (\) as image name in file system path since
    // it could be mixed with the name path by Windows and ArcGIS Server
    string imagePath = AppSettings.AppImagesPhyPath;
    string oldSiteName = (oldSite.Name).Replace("/", "_");

    string oldImgPath = string.Format("{0}\\{1}_{2}_{3}.png",
        imagePath, oldSite.Host, oldSite.Port, oldSiteName);

    string newSiteName2 = (newSiteName).Replace("/", "_");
    string newImagePath = string.Format("{0}\\{1}_{2}_{3}.png",
        imagePath, oldSite.Host, oldSite.Port, newSiteName2);

    if (File.Exists(oldImgPath))
    {
      File.Copy(oldImgPath, newImagePath);
    }
  }

  /// <summary>
  /// Updates the preview image on a renamed site. The only change is its new name
  /// </summary>
  /// <param name="oldSite"></param>
  /// <param name="newSiteName"></param>
  public static void UpdatePreviewImageForRenamedSite(ISite oldSite, string newSiteName)
  {
    // Do not use Backslash (\) as image name in file system path since
    // it could be mixed with the name path by Windows and ArcGIS Server
    string imagePath = AppSettings.AppImagesPhyPath;
    string oldSiteName = (oldSite.Name).Replace("/", "_");

    string oldImgPath = string.Format("{0}\\{1}_{2}_{3}.png",
        imagePath, oldSite.Host, oldSite.Port, oldSiteName);

    string newSiteName2 = (newSiteName).Replace("/", "_");
    string newImagePath = string.Format("{0}\\{1}_{2}_{3}.png",
        imagePath, oldSite.Host, oldSite.Port, newSiteName2);

    if (File.Exists(oldImgPath))
    {
      File.Move(oldImgPath, newImagePath);
    }
  }

  /// <summary>
  /// Removes the previous image that corresponds to the internal site name
  /// </summary>
  /// <param name="site"></param>
  public static void DeletePreviewImageForDeletedSite(ISite site)
  {
    string siteName = (site.Name).Replace("/", "_");
    
    // Do not use Backslash (\) as image name in file system path since
    // it could be mixed with the name path by Windows and ArcGIS Server
		string imagePath = string.Format("{0}\\{1}_{2}_{3}.png", 
			AppSettings.AppImagesPhyPath, 
      site.Host, site.Port,
      siteName);

    try
    {
      if (File.Exists(imagePath))
      {
        File.Delete(imagePath);
      }
    }
    catch
    { 
      // No need to display error information for operations on preview images 
    }
  }

  /// <summary>
  /// Creates a CartoImage from cache using a matching cache level
  /// </summary>
  /// <param name="tileFunctionality"></param>
  /// <param name="extent"></param>
  /// <param name="imageDescriptor"></param>
  /// <param name="matchingLevelIndex"></param>
  /// <param name="info"></param>
  /// <returns></returns>
  public static MapImage DrawFromTiles(ITileFunctionality tileFunctionality, string mapFunctionalityName, Envelope extent, ImageDescriptor imageDescriptor, int matchingLevelIndex, TileCacheInfo info)
  {
    try
    {
      LodInfo lodInfo = info.LodInfos[matchingLevelIndex];
      Point origin = info.Origin;
      extent = NavigationUtility.AdjustExtent(extent, imageDescriptor.Width, imageDescriptor.Height);
      double queryXMin = extent.XMin;
      double queryXMax = extent.XMax;
      double queryYMin = extent.YMin;
      double queryYMax = extent.YMax;
      double tileExtentHeight = lodInfo.TileExtentHeight;
      double tileExtentWidth = lodInfo.TileExtentWidth;
      double levelScale = lodInfo.Scale;
      int cacheImageWidth = info.Width;
      int cacheImageHeight = info.Height;

      double leftTileNumberUnder = (queryXMin - origin.X) / tileExtentWidth;
      int leftColUnder = (int)Math.Floor(leftTileNumberUnder);

      double topTileNumberUnder = (origin.Y - queryYMax) / tileExtentHeight;
      int topRowUnder = (int)Math.Floor(topTileNumberUnder);

      double rightTileNumberUnder = (queryXMax - origin.X) / tileExtentWidth;
      int rightColUnder = (int)Math.Floor(rightTileNumberUnder);

      double bottomTileNumberUnder = (origin.Y - queryYMin) / tileExtentHeight;
      int botRowUnder = (int)Math.Floor(bottomTileNumberUnder);

      IMapInformation mapInfo = ((IMapResource)((IGISFunctionality)tileFunctionality).Resource).MapInformation;

      int fullExtentColLeft = (int)Math.Floor((mapInfo.FullExtent.XMin - mapInfo.TileCacheInfo.Origin.X) / tileExtentWidth);
      int fullExtentRowTop = (int)Math.Floor((mapInfo.TileCacheInfo.Origin.Y - mapInfo.FullExtent.YMax) / tileExtentHeight);
      int fullExtentColRight = (int)Math.Ceiling((mapInfo.FullExtent.XMax - mapInfo.TileCacheInfo.Origin.X) / tileExtentWidth) - 1;
      int fullExtentRowBot = (int)Math.Ceiling((mapInfo.TileCacheInfo.Origin.Y - mapInfo.FullExtent.YMin) / tileExtentHeight) - 1;

      if (fullExtentColLeft < 0)
        fullExtentColLeft = 0;
      if (fullExtentRowTop < 0)
        fullExtentRowTop = 0;

      if (topRowUnder < fullExtentRowTop)
        topRowUnder = fullExtentRowTop;
      if (leftColUnder < fullExtentColLeft)
        leftColUnder = fullExtentColLeft;

      if (botRowUnder > fullExtentRowBot)
        botRowUnder = fullExtentRowBot;
      if (rightColUnder > fullExtentColRight)
        rightColUnder = fullExtentColRight;

      int boundsLeftRel = (int)Math.Floor((leftColUnder - leftTileNumberUnder) * cacheImageWidth);
      int boundsTopRel = (int)Math.Floor((topRowUnder - topTileNumberUnder) * cacheImageHeight);


      int cacheWidthRel = (int)Math.Round(extent.Width / lodInfo.Resolution);
      int cacheHeightRel = (int)Math.Round(extent.Height / lodInfo.Resolution);
      System.Drawing.Bitmap bmp = new System.Drawing.Bitmap(cacheWidthRel, cacheHeightRel);
      System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(bmp);

      MapImage mapImage = null;
      System.Drawing.Image img = null;
      for (int row = topRowUnder, verticalOffset = boundsTopRel;
        row <= botRowUnder && verticalOffset < cacheHeightRel;
        row++, verticalOffset = verticalOffset + cacheImageHeight)
        for (int col = leftColUnder, horizontalOffset = boundsLeftRel;
          col <= rightColUnder && horizontalOffset < cacheWidthRel;
          col++, horizontalOffset = horizontalOffset + cacheImageWidth)
        {

          mapImage = tileFunctionality.Draw(mapFunctionalityName, col, row, matchingLevelIndex);
          if (mapImage != null && (!string.IsNullOrEmpty(mapImage.Url) || mapImage.MimeData != null))
          {
            try
            {
              img = new System.Drawing.Bitmap(mapImage.GetImage());
              g.DrawImageUnscaled(img, horizontalOffset, verticalOffset);
            }
            catch { }
            finally
            {
              if (img != null) { img.Dispose(); img = null; }
            }
          }
        }

      g.Dispose();

      System.Drawing.Bitmap resizedBitmap = new System.Drawing.Bitmap(imageDescriptor.Width, imageDescriptor.Height);
      g = System.Drawing.Graphics.FromImage(resizedBitmap);

      g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Bilinear;
      g.DrawImage(bmp, new System.Drawing.Rectangle(0, 0, imageDescriptor.Width, imageDescriptor.Height));

      g.Dispose();
      bmp.Dispose();
      bmp = resizedBitmap;

      bmp.SetResolution(imageDescriptor.Dpi, imageDescriptor.Dpi);

      MimeData mimeData = new MimeData(ESRI.ArcGIS.ADF.Converter.ToByteArray(bmp, ESRI.ArcGIS.ADF.Web.Converter.ToMicrosoftImageFormat(imageDescriptor.ImageFormat)), ESRI.ArcGIS.ADF.Web.Converter.ToMicrosoftImageFormat(imageDescriptor.ImageFormat));
      MapImage map = new MapImage(mimeData);
      
      map.ImageExtent = extent;
      map.ImageScale = levelScale;
      bmp.Dispose();
      return map;
    }
    catch (Exception ex)
    {
      throw ex;
    }
  }
}
