/*
 * Keeps a fixed stack of Piccolo layers, indexed by layer ID, and places drawing shapes and their
 * paths on them using per-shape-type layer records loaded from a data file into G.LayerRecords.
 * After construction, Initialize must be called to create the layers and attach them to the camera
 * and canvas root, because every index-based method assumes they exist. AssignLayer and
 * ChangeLayer move a shape by removing it from whatever layer holds it and adding it to the chosen
 * one, keeping shape.DrawingLayerID and shape.Layer in step. Lower IDs sit in front, so the Move
 * methods step toward 0 to bring a shape forward and toward MaxLayers - 1 to send it back.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using WelnoVex.AirportDesignEditor.ObjectProperties;
using WelnoVex.AirportDesignEditor.Shapes;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    public class SYRITIALayerCollection : IADELayerCollection
    {
        /// <summary>
        /// The index in this list is the layer ID; the list stays empty until Initialize runs, and
        /// again after ClearAll.
        /// </summary>
        private readonly List<PLayer> layers = new List<PLayer>();

        public PCamera Camera { get; set; }

        public PCanvas Canvas { get; set; }

        public int MaxLayers { get; set; }
        
        /// <summary>
        /// Loads the layer records but creates no layers; Initialize must still be called.
        /// </summary>
        public SYRITIALayerCollection(PCanvas canvas, PCamera camera, int maxLayers, string dataFile)
        {
            this.Canvas = canvas;
            this.Camera = camera;
            this.MaxLayers = maxLayers;
            CreateLayerDictionary(dataFile);
        }

        /// <summary>
        /// Uses a fresh canvas and camera with 100 layers and loads no layer records.
        /// </summary>
        public SYRITIALayerCollection()
        {
            Canvas = new PCanvas();
            Camera = new PCamera();
            MaxLayers = 100;
        }

        /// <summary>
        /// Adds the shape to the layer already set in shape.Layer, and does nothing if none is set.
        /// While a project is loading the child is added without a check; otherwise it is added
        /// only if it is not already among the layer's nodes.
        /// </summary>
        public void AddShapeToLayer(SYRITIAShapeBase shape)
        {
            if (shape.Layer == null) return;
            if(G.LoadingProject)
            {
                shape.Layer.AddChild(shape);
            }
            else
            {
                if (!shape.Layer.AllNodes.Contains(shape)) shape.Layer.AddChild(shape);
            }
        }

        /// <summary>
        /// IDs outside 0 to MaxLayers - 1 are ignored and leave the shape unchanged. No previous
        /// layer is cleared here; ChangeLayer does that first.
        /// </summary>
        public void AddShapeToLayer(SYRITIAShapeBase shape, int layerID)
        {
            if(layerID >= 0 && layerID < MaxLayers)
            {
                shape.DrawingLayerID = layerID;
                shape.Layer = layers[layerID];
                if(!layers[layerID].AllNodes.Contains(shape))layers[layerID].AddChild(shape);
            }
        }

        /// <summary>
        /// The path goes on the default layer for the shape's type, not on the layer the shape
        /// currently uses.
        /// </summary>
        public void AddPathToLayer(SYRITIAShapeBase shape, PPath path)
        {
            int layerID = getDefaultLayerID(shape);

            // Layer may already contain this path.

            if(!layers[layerID].AllNodes.Contains(path)) layers[layerID].AddChild(path);
        }

        /// <summary>
        /// Outside project loading, the shape is first removed from every layer so that it ends up
        /// on only one.
        /// </summary>
        public void AssignLayer(SYRITIAShapeBase shape)
        {
            if(!G.LoadingProject) RemoveShapeFromLayer(shape);
            ShapeLayerRecord record = U.GetShapeLayerRecord(shape);

            // A stored ID outside the record's range falls back to the default: with minimum 3,
            // maximum 5 and default 4, a shape on layer 7 goes to layer 4.
            if (shape.DrawingLayerID < record.MinimumLayer || shape.DrawingLayerID > record.MaximumLayer)
            {
                shape.DrawingLayerID = record.DefaultLayer;
            }
            shape.Layer = layers[shape.DrawingLayerID];
            AddShapeToLayer(shape);
            shape.Draw(shape.IsSelected ? Enumerations.DrawType.Selected : Enumerations.DrawType.Normal);
        }

        /// <summary>
        /// After this, Initialize is needed again before any layer is used.
        /// </summary>
        public void ClearAll()
        {
            foreach (PLayer layer in layers)
            {
                layer.RemoveAllChildren();
                Camera.RemoveLayer(layer);
                Canvas.Root.RemoveChild(layer);
            }
            layers.Clear();
        }

        /// <summary>
        /// Removes every child of the default layer for the shape's type, including other shapes
        /// and paths there.
        /// </summary>
        public void ClearDefaultLayer(SYRITIAShapeBase shape)
        {
            int layerID = getDefaultLayerID(shape);

            layers[layerID].RemoveAllChildren();
        }

        /// <summary>
        /// Each line of the file becomes one ShapeLayerRecord keyed by its Key. If the file is
        /// missing, the existing records are kept.
        /// </summary>
        public void CreateLayerDictionary(string dataFile)
        {
            if (File.Exists(dataFile))
            {
                G.LayerRecords.Clear();
                foreach (var record in from entry in File.ReadAllLines(dataFile) select new ShapeLayerRecord(entry))
                {
                    G.LayerRecords.Add(record.Key, record);
                }
            }
        }

        public PLayer GetLayer(SYRITIAShapeBase shape)
        {
            return layers[getDefaultLayerID(shape)];
        }

        public void Initialize()
        {
            for(int n = 0; n < MaxLayers; n++)
            {
                layers.Add(new PLayer());
            }
            // Layers are attached from the highest ID down, so layer 0 is added last and paints
            // over the others, which puts lower IDs in front.
            for (int n = MaxLayers - 1; n >= 0; n--)
            {
                layers[n].ChildrenPickable = true;
                Camera.AddLayer(layers[n]);
                Canvas.Root.AddChild(layers[n]);
            }
        }

        /// <summary>
        /// Every layer is searched and the shape is removed wherever it is found; shape.Layer and
        /// DrawingLayerID are left as they are.
        /// </summary>
        public void RemoveShapeFromLayer(SYRITIAShapeBase shape)
        {
            if(shape.Layer == null)
            {
                return;
            }
            foreach (PLayer layer in layers)
            {
                if(layer.AllNodes.Contains(shape))
                {
                    layer.RemoveChild(shape);
                }
            }
        }

        public void RemovePathFromLayer(SYRITIAShapeBase shape, PPath path)
        {
            int layerID = getDefaultLayerID(shape);

            if (layers[layerID].AllNodes.Contains(path))
            {
                layers[layerID].RemoveChild(path);
            }
        }

        public void SetLayerOffsets(PointF offset)
        {
            // All layers share one offset so they pan together.
            foreach (PLayer layer in layers) layer.Offset = offset;
        }

        private int getDefaultLayerID(SYRITIAShapeBase shape)
        {
            var record = U.GetShapeLayerRecord(shape);
            return record.DefaultLayer;
        }
        public void SetLayerToDefault(SYRITIAShapeBase shape) => ChangeLayer(shape, getDefaultLayerID(shape));

        /// <summary>
        /// Moves one layer toward the front, no further than the record's minimum, or 0 when
        /// constraints are ignored. It returns false when the type has no record or is already at
        /// that bound: with minimum 2, a shape on layer 3 moves to 2 and returns true, and a second
        /// call returns false.
        /// </summary>
        public bool MoveForward(SYRITIAShapeBase shape, bool ignoreContraints)
        {
            ShapeLayerRecord record = U.GetShapeLayerRecord(shape);
            if (G.LayerRecords.ContainsKey(record.Key))
            {
                int minimum = ignoreContraints ? 0 : (int)G.LayerRecords[record.Key].MinimumLayer;
                if (shape.DrawingLayerID > minimum)
                {
                    this.ChangeLayer(shape, shape.DrawingLayerID - 1);
                    return true;
                }
                return false;
            }
            return false;
        }

        /// <summary>
        /// Mirrors MoveForward, stepping one layer back, bounded by the record's maximum or by
        /// MaxLayers - 1.
        /// </summary>
        public bool MoveBack(SYRITIAShapeBase shape, bool ignoreConstraints)
        {
            ShapeLayerRecord record = U.GetShapeLayerRecord(shape);
            if (G.LayerRecords.ContainsKey(record.Key))
            {
                int maximum = ignoreConstraints ? MaxLayers - 1 : (int)G.LayerRecords[record.Key].MaximumLayer;
                if (shape.DrawingLayerID < maximum)
                {
                    this.ChangeLayer(shape, shape.DrawingLayerID + 1);
                    return true;
                }
                return false;
            }
            return false;
        }

        /// <summary>
        /// Jumps straight to the front bound instead of stepping.
        /// </summary>
        public bool Move2Front(SYRITIAShapeBase shape, bool ignoreContraints)
        {
            ShapeLayerRecord record = U.GetShapeLayerRecord(shape);
            if (G.LayerRecords.ContainsKey(record.Key))
            {
                int newLayer = ignoreContraints ? 0 : (int)G.LayerRecords[record.Key].MinimumLayer;
                if (shape.DrawingLayerID > newLayer)
                {
                    this.ChangeLayer(shape, newLayer);
                    return true;
                }
                return false;
            }
            return false;
        }

        /// <summary>
        /// Jumps straight to the back bound, which is the record's maximum or MaxLayers - 1.
        /// </summary>
        public bool Move2Back(SYRITIAShapeBase shape, bool ignoreConstraints)
        {
            ShapeLayerRecord record = U.GetShapeLayerRecord(shape);
            if (G.LayerRecords.ContainsKey(record.Key))
            {
                int newLayer = ignoreConstraints ? MaxLayers - 1 : (int)G.LayerRecords[record.Key].MaximumLayer;
                if (shape.DrawingLayerID < newLayer)
                {
                    this.ChangeLayer(shape, newLayer);
                    return true;
                }
                return false;
            }
            return false;
        }

        /// <summary>
        /// Change the shape's current layer to the newLayerID.
        /// It will remove it from its current layer.
        /// </summary>
        /// <param name="shape">The shape being moved.</param>
        /// <param name="newLayerID">The ID of the new layer.</param>
        public void ChangeLayer(SYRITIAShapeBase shape, int newLayerID)
        {
            // An out-of-range ID leaves the shape on its current layer, because removal happens
            // only inside this check.
            if(newLayerID >= 0 && newLayerID < MaxLayers)
            {
                this.RemoveShapeFromLayer(shape);
                this.AddShapeToLayer(shape, newLayerID);
            }
        }
    }
}
