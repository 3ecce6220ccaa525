using System.Drawing;

namespace WelnoVex.AirportDesignEditor.Listers {
  using System;
  using System.Collections.Generic;
  using System.Linq;
  using System.Windows.Forms;
  using BrightIdeasSoftware;
  using AMS.Profile;
  using PropertyBagLib;
  using WelnoVex.AirportDesignEditor.Enumerations;
  using WelnoVex.Flightsim.Enumerations;
  using WelnoVex.Flightsim.Scenery;
  using WelnoVex.Flightsim.Scenery.SceneryObject;
  using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
  using WelnoVex.Flightsim.Types;
  using WelnoVex.Flightsim.Common;
  using WelnoVex.Flightsim.SYRITIAExtensions;
  using WelnoVex.Flightsim.Helpers;
  using WelnoVex.AirportDesignEditor.Helpers;
  using WelnoVex.General;

  public partial class Lister : System.Windows.Forms.Form {
    #region View Generation

    private FSPropertiesView GetMarkerView(FSPropertiesView view, Marker marker) {
      view.SceneryObject = marker;
      view["Type"] = "MARKER";
      view["Ident"] = marker.Ident;
      view["Name"] = marker.MarkerType.ToString();
      double distance = FSCoordMath.DistanceBetweenPoints(marker, FSEnvironment.CurrentAirport, FSEnvironment.CoordMathMethod) / 1852;
      view["Distance"] = distance.ToString("#0.0");
      view["LockStatus"] = marker.LockStatus;
      view["Comment"] = marker.Comment;
      view["ForceSkipCompile"] = marker.ForceSkipCompile.YesNo();

      return view;
    }

    private FSPropertiesView GetVorView(FSPropertiesView view, Vor vor) {
      view.SceneryObject = vor;
      if (vor.DmeOnly) view["Type"] = "DME";
      else if (vor.DmePresent) view["Type"] = "VOR/DME";
      else view["Type"] = "VOR";
      view["Ident"] = vor.Ident;
      view["Name"] = vor.VorName;
      view["Frequency"] = vor.Frequency.ToString("000.000 Mhz");
      view["AirportID"] = vor.AirportID;
      double distance = FSCoordMath.DistanceBetweenPoints(vor, FSEnvironment.CurrentAirport, FSEnvironment.CoordMathMethod) / 1852;
      view["Distance"] = distance.ToString("#0.0");
      view["LockStatus"] = vor.LockStatus;
      view["Comment"] = vor.Comment;
      view["ForceSkipCompile"] = vor.ForceSkipCompile.YesNo();

      return view;
    }

    private FSPropertiesView GetTacanView(FSPropertiesView view, Tacan tacan) {
      view.SceneryObject = tacan;
      view["Type"] = "TACAN";
      view["Ident"] = tacan.TacanIdent;
      view["Name"] = tacan.TacanName;
      view["Frequency"] = tacan.Channel;
      double distance = FSCoordMath.DistanceBetweenPoints(tacan, FSEnvironment.CurrentAirport, FSEnvironment.CoordMathMethod) / 1852;
      view["Distance"] = distance.ToString("#0.0");
      view["LockStatus"] = tacan.LockStatus;
      view["Comment"] = tacan.Comment;
      view["ForceSkipCompile"] = tacan.ForceSkipCompile.YesNo();

      return view;
    }

    private FSPropertiesView GetNdbView(FSPropertiesView view, Flightsim.Scenery.SceneryObject.Ndb ndb) {
      view.SceneryObject = ndb;
      view["Type"] = "NDB";
      view["Ident"] = ndb.Ident;
      view["Name"] = ndb.NdbName;
      view["Frequency"] = ndb.Frequency.ToString("#000.00 Khz");
      view["Airport"] = ndb.Airport;
      double distance = FSCoordMath.DistanceBetweenPoints(ndb, FSEnvironment.CurrentAirport, FSEnvironment.CoordMathMethod) / 1852;
      view["Distance"] = distance.ToString("#0.0");
      view["LockStatus"] = ndb.LockStatus;
      view["Comment"] = ndb.Comment;
      view["ForceSkipCompile"] = ndb.ForceSkipCompile.YesNo();

      return view;
    }

    private FSPropertiesView GetIlsView(SceneryBase item, FSPropertiesView view) {
      var ils = (Vor)item;
      view.SceneryObject = ils;
      view["Type"] = "ILS";
      view["Ident"] = ils.Ident;
      view["Name"] = ils.VorName;
      view["Frequency"] = ils.Frequency.ToString("#00.000 Mhz");
      view["AirportID"] = ils.AirportID;

      double distance = FSCoordMath.DistanceBetweenPoints(ils, FSEnvironment.CurrentAirport, FSEnvironment.CoordMathMethod) / 1852;
      view["Distance"] = distance.ToString("#0.0");
      view["LockStatus"] = ils.LockStatus;
      view["Comment"] = ils.Comment;
      view["ForceSkipCompile"] = ils.ForceSkipCompile.YesNo();

      return view;
    }

    private FSPropertiesView GetNavaidView() {
      var view = new FSPropertiesView();
      view.Properties.Add(new PropertySpec("Type", typeof(string)));
      view.Properties.Add(new PropertySpec("Ident", typeof(string)));
      view.Properties.Add(new PropertySpec("Name", typeof(string)));
      view.Properties.Add(new PropertySpec("Frequency", typeof(string)));
      view.Properties.Add(new PropertySpec("AirportID", typeof(string)));
      view.Properties.Add(new PropertySpec("Distance", typeof(double)));
      view.Properties.Add(new PropertySpec("LockStatus", typeof(LockStatus)));
      view.Properties.Add(new PropertySpec("Comment", typeof(string)));

      return view;
    }

    #endregion

    #region Type Specific List Routines

    private void ProcessJetwayList() {
      HideControls();
      edit.Visible = true;
      delete.Visible = true;

      OLVColumn colListPos = ListersHelper.NewOlvColumn("Gate", "GateName", 100, HorizontalAlignment.Left, true);
      objectList1.AllColumns.Add(colListPos);

      colListPos = ListersHelper.NewOlvColumn("Number", "ParkingNumber", 100, HorizontalAlignment.Center, true);
      objectList1.AllColumns.Add(colListPos);

      colListPos = ListersHelper.NewOlvColumn("Gate Type", "GateType", 120, HorizontalAlignment.Left, true);
      objectList1.AllColumns.Add(colListPos);

      colListPos = ListersHelper.NewOlvColumn("Heading", "Heading", 80, HorizontalAlignment.Right, true);
      colListPos.AspectToStringFormat = "{0:000.0}";
      objectList1.AllColumns.Add(colListPos);

      var navigationName = String.Format("Offset {0}", DefinedUnits.Dimension);
      colListPos = ListersHelper.NewOlvColumn(navigationName, "ParkingOffset", 80, HorizontalAlignment.Right, true);
      colListPos.AspectToStringFormat = "{0:###0.0}";
      colListPos.ToolTipText = "Distance of jetway from parking spot";
      objectList1.AllColumns.Add(colListPos);

      colListPos = ListersHelper.NewOlvColumn("Image Complexity", "ImageComplexity", 150, HorizontalAlignment.Left, true);
      objectList1.AllColumns.Add(colListPos);

      AddAllCommonColumns();

      objectList1.RebuildColumns();
      LoadObjectListState();
      List<FSPropertiesView> dataSource = new List<FSPropertiesView>();

      foreach (SceneryBase af in FSEnvironment.CurrentAirport.Items) {
        if (af.Type != SceneryObjectType.Jetway) continue;

        af.GenerateView("Lister");
        FSPropertiesView view = af.GetView("Lister");

        ProcessCommonFields(view, af);

        dataSource.Add(view);
      }
      objectList1.SetObjects(dataSource);
    }

    private void ProcessCustomGroundObjects() {
      HideControls();

      edit.Visible = true;
      delete.Visible = true;
      setDefaultDrawFlags.Visible = true;
      setDefaultDrawFlags.Enabled = false;
      setDefaultDrawFlags.Text = "Set GP Layer";


      OLVColumn colListPos = ListersHelper.NewOlvColumn("Type", "Type", 75, HorizontalAlignment.Left, true);
      colListPos.ToolTipText = "Line or Poly";
      objectList1.AllColumns.Add(colListPos);

      colListPos = ListersHelper.NewOlvColumn("Texture", "MainTexture", CommentWidth, HorizontalAlignment.Left, true);
      objectList1.AllColumns.Add(colListPos);

      colListPos = ListersHelper.NewOlvColumn("Texture Type", "TextureType", CommentWidth, HorizontalAlignment.Left, true);
      objectList1.AllColumns.Add(colListPos);

      colListPos = ListersHelper.NewOlvColumn("Width", "Width", 75, HorizontalAlignment.Right, true);
      colListPos.AspectToStringFormat = "{0:###0.00}";
      colListPos.ToolTipText = "Width of Line";
      objectList1.AllColumns.Add(colListPos);

      colListPos = ListersHelper.NewOlvColumn("Outline Texture", "GPOutlineTexture", CommentWidth, HorizontalAlignment.Left, true);
      colListPos.ToolTipText = "Background or Outline Texture";
      objectList1.AllColumns.Add(colListPos);

      colListPos = ListersHelper.NewOlvColumn("Outline Width", "GPOutlineWidth", 75, HorizontalAlignment.Right, true);
      colListPos.AspectToStringFormat = "{0:###0.00}";
      colListPos.ToolTipText = "Width of Outline or Backing Line";
      objectList1.AllColumns.Add(colListPos);

      colListPos = ListersHelper.NewOlvColumn("GP Layer", "GpLayer", 75, HorizontalAlignment.Right, true);
      colListPos.AspectToStringFormat = "{0:00}";
      objectList1.AllColumns.Add(colListPos);

      if (G.ProKeyActive) {
        colListPos = ListersHelper.NewOlvColumn("Custom Hide", "CustomHide", 75, HorizontalAlignment.Center, false);
        colListPos.ToolTipText = "If true this object is hidden via the custom hide function";
        objectList1.AllColumns.Add(colListPos);
      }

      objectList1.RebuildColumns();

      objectList1.SmallImageList = smallGpObjectImageList;
      objectList1.AllColumns[0].ImageGetter = (rowObject) => {
        FSPropertiesView view = (FSPropertiesView)rowObject;
        return view.SceneryObject.Type == SceneryObjectType.CustomGroundLine ? 1 : 0;
      };

      LoadObjectListState();
      List<FSPropertiesView> dataSource = new List<FSPropertiesView>();

      foreach (SceneryBase af in FSEnvironment.CurrentAirport.Parent.Items) {
        if (af.Type != SceneryObjectType.CustomGroundLine && af.Type != SceneryObjectType.CustomGroundPoly) continue;

        af.GenerateView("Lister");
        FSPropertiesView view = af.GetView("Lister");

        PropertySpec pspType = new PropertySpec("Type", typeof(string));
        view.Properties.Add(pspType);
        if (af.Type == SceneryObjectType.CustomGroundLine) {
          view["Type"] = "Line";
        }
        else {
          view["Type"] = "Poly";
        }

        ProcessCommonFields(view, af);

        dataSource.Add(view);
      }
      objectList1.SetObjects(dataSource);
    }

    private void ProcessShapePolyList() {
      HideControls();
      edit.Visible = true;
      delete.Visible = true;

      OLVColumn colListPos = ListersHelper.NewOlvColumn("Type", "TerrainType", 105, HorizontalAlignment.Left, true);
      objectList1.AllColumns.Add(colListPos);

      colListPos = ListersHelper.NewOlvColumn("Tag Name", "TerrainTagName", 250, HorizontalAlignment.Left, true);
      objectList1.AllColumns.Add(colListPos);

      var navigationName = "Alt. " + DefinedUnits.Altitude.ToString();
      colListPos = ListersHelper.NewOlvColumn(navigationName, "Altitude", 150, HorizontalAlignment.Right, true);
      colListPos.AspectToStringFormat = "{0:####0.00}";
      objectList1.AllColumns.Add(colListPos);

      colListPos = ListersHelper.NewOlvColumn("Edit Points", "EditIndividualPoints", 75, HorizontalAlignment.Center, true);
      colListPos.ToolTipText = "Checked if poly is set to edit individual point altitudes";
      objectList1.AllColumns.Add(colListPos);

      AddCommonColumns(true, true, false, true);

      objectList1.RebuildColumns();
      LoadObjectListState();
      List<FSPropertiesView> dataSource = new List<FSPropertiesView>();

      foreach (SceneryBase af in FSEnvironment.CurrentAirport.Parent.Items) {
        if (af.Type == SceneryObjectType.ShapePolygon || af.Type == SceneryObjectType.AerodromeBoundary) {
          af.GenerateView("Lister");
          FSPropertiesView view = af.GetView("Lister");

          ProcessCommonFields(view, af);

          dataSource.Add(view);
        }
      }

      objectList1.SetObjects(dataSource);
    }

    private void ProcessStartList() {
      HideControls();
      edit.Visible = true;
      delete.Visible = true;

      objectList1.SmallImageList = smallStartImageList;

      OLVColumn colListPos = ListersHelper.NewOlvColumn("Start Type", "StartType", 100, HorizontalAlignment.Left, true);
      objectList1.AllColumns.Add(colListPos);

      colListPos = ListersHelper.NewOlvColumn("Runway ID", "StartRunwayID", 150, HorizontalAlignment.Left, true);
      objectList1.AllColumns.Add(colListPos);

      colListPos = ListersHelper.NewOlvColumn("Heading", "Heading", 100, HorizontalAlignment.Right, true);
      colListPos.AspectToStringFormat = "{0:000.0}";
      objectList1.AllColumns.Add(colListPos);

      if (FSEnvironment.AirportIsSloped) {
        var navigationName = "Alt. " + DefinedUnits.Altitude.ToString();
        colListPos = ListersHelper.NewOlvColumn(navigationName, "Altitude", 80, HorizontalAlignment.Right, true);
        colListPos.AspectToStringFormat = "{0:####0.00}";
        objectList1.AllColumns.Add(colListPos);
      }

      AddAllCommonColumns();

      objectList1.AllColumns[0].ImageGetter = (rowObject) => {
        FSPropertiesView view = (FSPropertiesView)rowObject;
        Start start = (Start)view.SceneryObject;
        return start.StartType == StartType.HELPER ? 1 : 0;
      };


      objectList1.RebuildColumns();
      LoadObjectListState();
      var dataSource = new List<FSPropertiesView>();

      foreach (SceneryBase af in FSEnvironment.CurrentAirport.Items) {

        if (af.Type != SceneryObjectType.Start) continue;
        af.GenerateView("Lister");
        FSPropertiesView view = af.GetView("Lister");

        ProcessCommonFields(view, af);

        dataSource.Add(af.GetView("Lister"));
      }

      objectList1.SetObjects(dataSource);
    }

    #endregion

    #region Common Column Routines

    private void CreateCommonColumns() {
      lockStatusColumn = ListersHelper.NewOlvColumn("Lock", "LockStatus", 50, HorizontalAlignment.Center, false);

      commentColumn = ListersHelper.NewOlvColumn("Comments", "Comment", CommentWidth, HorizontalAlignment.Left, true);

      forceSkipCompileColumn = ListersHelper.NewOlvColumn("Force Skip Compile", "ForceSkipCompile", 75, HorizontalAlignment.Center, false);
      forceSkipCompileColumn.ToolTipText = "If true SYRITIA will not include this when compiling the project";

      customHideColumn = ListersHelper.NewOlvColumn("Custom Hide", "CustomHide", 75, HorizontalAlignment.Center, false);
      customHideColumn.ToolTipText = "If true this object is hidden via the custom hide function";
    }

    private void AddCommonColumns(bool lockStatus, bool comment, bool skip, bool hide) {
      if (lockStatus) {
        objectList1.AllColumns.Add(lockStatusColumn);
      }

      if (comment) {
        objectList1.AllColumns.Add(commentColumn);
      }

      if (!G.ProKeyActive) return;

      if (skip) {
        objectList1.AllColumns.Add(forceSkipCompileColumn);
      }

      if (hide) {
        objectList1.AllColumns.Add(customHideColumn);
      }
    }

    private void AddAllCommonColumns() {
      AddCommonColumns(true, true, true, true);
    }

    private void ProcessCommonFields(FSPropertiesView view, SceneryBase item) {
      view.AddProperty(new PropertySpec("CustomHide", typeof(string)));
      view["CustomHide"] = FSEnvironment.SceneryFile.HiddenList.Contains(item).YesNo();
    }

    #endregion

    #region Printing Routines

    private void ApplyPrinterFormat() {
      listViewPrinter1.CellFormat = null;
      listViewPrinter1.ListFont = new Font("Ms Sans Serif", 9);

      // A dark gray pen
      listViewPrinter1.ListGridPen = new Pen(Brushes.DarkGray, 0.5f);

      // Blue to white background
      listViewPrinter1.HeaderFormat = BlockFormat.Header(new Font("Verdana", 24, FontStyle.Bold));
      listViewPrinter1.HeaderFormat.BackgroundBrush = new System.Drawing.Drawing2D.LinearGradientBrush(new Rectangle(0, 0, 1, 1), Color.DarkBlue, Color.White, System.Drawing.Drawing2D.LinearGradientMode.Horizontal);

      // White to blue background
      listViewPrinter1.FooterFormat = BlockFormat.Footer();
      listViewPrinter1.FooterFormat.BackgroundBrush = new System.Drawing.Drawing2D.LinearGradientBrush(new Rectangle(0, 0, 1, 1), Color.White, Color.DarkBlue, System.Drawing.Drawing2D.LinearGradientMode.Horizontal);

      listViewPrinter1.GroupHeaderFormat = BlockFormat.GroupHeader();

      // Verdana size 10 column headers
      listViewPrinter1.ListHeaderFormat = BlockFormat.ListHeader(new Font("Verdana", 10));

      // No watermark
      listViewPrinter1.WatermarkFont = null;
      listViewPrinter1.WatermarkColor = Color.Empty;
    }

    private void PrintClick(object sender, EventArgs e) {
      try {
        listViewPrinter1.PrintWithDialog();
      }
      catch (Exception ex) {
        MessageBox.Show(ex.Message);
      }
    }

    private void PrintPreviewClick(object sender, EventArgs e) {
      try {
        listViewPrinter1.PrintPreview();
      }
      catch (Exception ex) {
        MessageBox.Show(ex.Message);
      }
    }

    #endregion

    #region Event Routines

    private void OnCloseClick(object sender, EventArgs e) {
      ProcessReorder();

      if (WindowState == FormWindowState.Minimized) {
        G.Settings.SetValue("WINDOW", "ListState", FormWindowState.Normal.ToString());
        G.Settings.SetValue("WINDOW", "ListTop", 50);
        G.Settings.SetValue("WINDOW", "ListLeft", 50);
        G.Settings.SetValue("WINDOW", "ListWidth", 900);
        G.Settings.SetValue("WINDOW", "ListHeight", 600);
      }
      else {
        G.Settings.SetValue("WINDOW", "ListTop", this.Top);
        G.Settings.SetValue("WINDOW", "ListLeft", this.Left);
        G.Settings.SetValue("WINDOW", "ListWidth", this.Width);
        G.Settings.SetValue("WINDOW", "ListHeight", this.Height);
        G.Settings.SetValue("WINDOW", "ListState", WindowState.ToString());
      }


      G.Settings.SetValue("LISTER", "z" + selectedListType.ToString(), zoomFactor.Value.ToString());
      Close();
    }

    #endregion

  }
}
