using System;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public partial class MarkSymbol : Symbol
    {
        #region "Member Variables"
        //default value and _required variables for all optional properties
        //of the  Shape    
        private bool _Shape_Required = true;        
        /// <summary>
        /// Shape is always written, even when it is Circle, because _Shape_Required is true.
        /// </summary>
        private Shape _Shape_Default = Shape.Circle;
        private Shape _Shape = Shape.Circle;

        /// <summary>
        /// Fill and Edge start out null and are written only after they have been assigned or
        /// parsed.
        /// </summary>
        private Fill _Fill;
        private Stroke _Edge;

        //default value and _required variables for all optional properties
        //of the Reserved for third-party extensions.   
        private bool _ExtendedData1_Required;
        private string _ExtendedData1 = "";        
       
        #endregion

        #region "Constructors"
        //No default value constructor
        public MarkSymbol()
        {
        }

        //Constructs the complex object from a DOM node
        public MarkSymbol(XmlNode node) : base(node) 
        {
            XmlNode currentNode = node.FirstChild;

            while (currentNode != null)
            {
                // Elements belonging to the base Symbol are handled by base(node); this loop only
                // picks up the mark-specific names.
                switch (currentNode.Name)
                {
                    //For each property call the associated parse method
                    case "Shape" :
                        this.CreateShape(currentNode);
                        break;
                    
                    case "Fill":
                        this.CreateFill(currentNode);
                        break;


                    case "Edge":
                        this.CreateEdge(currentNode);
                        break;

                    case "ExtendedData1" :
                        this.CreateExtendedData1(currentNode);
                        break;
                }

                //when done with the current node, go to the next one
                currentNode = currentNode.NextSibling;
            };
        }
        #endregion

        #region "AddToDom method"
        //Adds the complex object and all of its properites to the parent node
        public override void AddToDom(XmlDocument doc, XmlElement node)    
        {
            //add all of the Properties
            base.AddToDom(doc, node);
            // The base Symbol properties come first, so they precede Shape in the output.
            this.AddShapeToDom(doc, node, "Shape");
            this.AddFillToDom(doc, node, "Fill");
            this.AddEdgeToDom(doc, node, "Edge");
            this.AddExtendedData1ToDom(doc, node, "ExtendedData1");            
        }
        #endregion

        #region "Clone Method"
        //returns a deep copy of the complex type
        public override LayerDefinitionObject Clone()
        {
            //create a temp XML document to write to
            XmlDocument doc = new XmlDocument();

            //create the root element and add it to the XmlDocument
            XmlElement node = doc.CreateElement("MarkSymbol","");

            // The temporary document gives AddToDom somewhere to create the elements it needs for
            // the copy.
            doc.AppendChild(node);

            //add this object's node to the document
            this.AddToDom(doc,node);

            //return a new instance from this node
            return new MarkSymbol(node);
        }
        #endregion

        #region "Shape Properties"
        public Shape Shape
        {
            get {return _Shape;}
            set 
            {
                this._Shape = value;
                this.OnPropertyChanged("Shape");                
            }
        }

        //adds Shape to the DOM
        private void AddShapeToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._Shape_Required || this._Shape != this._Shape_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerText = this._Shape.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the Shape node, and creates an object from it.   
        private void CreateShape(XmlNode node)
        {
           // Text that is not a Shape member name throws, so an invalid shape makes the whole
           // MarkSymbol fail to load.
           this.Shape = (Shape)Enum.Parse(this._Shape.GetType(), node.InnerText);;
        }
        #endregion

        #region "Fill Properties"
        public Fill Fill
        {
 	        get 
	        { 
		         return _Fill;
	        }
	        set 
	        { 
                // Detach the previous fill first so it no longer forwards changes after being
                // replaced.
                if (_Fill != null)
                    _Fill.ModelChanged -= this.OnChildModelChanged;

        		_Fill = value;
                this.OnPropertyChanged("Fill");

                if (_Fill != null)
                    _Fill.ModelChanged += this.OnChildModelChanged;
	        }
        }

        //adds Fill to the DOM
        private void AddFillToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //only write these if the the parent object is not null or 
             //the parent is required in some situations
            if (_Fill != null)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //add the node to the parent
                 parent.AppendChild(node);

                 _Fill.AddToDom(doc, node);
             }
         }

        //parses the node, and creates an object from it.   
        private void CreateFill(XmlNode node)
        {
           this.Fill = new Fill(node);
        }
        #endregion 
 
        #region "Edge Properties"
        public Stroke Edge
        {
 	        get 
	        { 
		         return _Edge;
	        }
	        set 
	        { 
                // The same unsubscribe-then-subscribe order keeps exactly one handler attached to
                // the current Edge.
                if (_Edge != null)
                    _Edge.ModelChanged -= this.OnChildModelChanged;

        		_Edge = value;
                this.OnPropertyChanged("Edge");

                if (_Edge != null)
                    _Edge.ModelChanged += this.OnChildModelChanged;
	        }
        }

        //adds Edge to the DOM
        private void AddEdgeToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //only write these if the the parent object is not null or 
             //the parent is required in some situations
            if (_Edge != null)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //add the node to the parent
                 parent.AppendChild(node);

                 _Edge.AddToDom(doc, node);
             }
         }

        //parses the node, and creates an object from it.   
        private void CreateEdge(XmlNode node)
        {
           this.Edge = new Stroke(node);
        }
        #endregion 

        #region "ExtendedData1 Properties"
        public string ExtendedData1
        {
            get {return _ExtendedData1;}
            set 
            {
                this._ExtendedData1 = value;
                this.OnPropertyChanged("ExtendedData1");                
            }
        }

        //adds ExtendedData1 to the DOM
        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._ExtendedData1_Required || this._ExtendedData1 != "")
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerXml = this._ExtendedData1.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the ExtendedData1 node, and creates an object from it.   
        private void CreateExtendedData1(XmlNode node)
        {
           // The raw inner markup is stored so it can be written back unchanged with InnerXml.
           this.ExtendedData1 = node.InnerXml;
        }
        #endregion
    }
}
