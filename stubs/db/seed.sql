-- Seed of the stand-in DNN database: portal 0, its host user and root folder, and one
-- psSlideRotator module on each of tabs 1-5, set to ContentType 1-5, and a responsive image show
-- on tab 6.
USE dnn;
INSERT INTO dnn_Portals VALUES (0, 'Stand-in portal', 'Portals/0');
INSERT INTO dnn_Users VALUES (1, 'host', 'Host Account');
INSERT INTO dnn_Folders (PortalID, FolderPath) VALUES (0, '');
INSERT INTO dnn_Modules VALUES
  (1, 1, 0, 'Image slide show', 'psSlideRotator', 'psSlideRotator'),
  (2, 2, 0, 'HTML slide show', 'psSlideRotator', 'psSlideRotator'),
  (3, 3, 0, 'Interactive buttons', 'psSlideRotator', 'psSlideRotator'),
  (4, 4, 0, 'Flex slider', 'psSlideRotator', 'psSlideRotator'),
  (5, 5, 0, 'Full-screen cycle', 'psSlideRotator', 'psSlideRotator'),
  (6, 6, 0, 'Responsive image slide show', 'psSlideRotator', 'psSlideRotator');
INSERT INTO dnn_ModuleSettings VALUES
  (1, 'ContentType', '1'), (1, 'Width', '600'), (1, 'Height', '300'), (1, 'TransEffect', 'fade'),
  (1, 'Speed', '3000'), (1, 'TransSpeed', '1000'), (1, 'ShowTextOverlayPos', '3'), (1, 'TextOverlayHeight', '60'),
  (1, 'TitleColour', '#ffffff'), (1, 'TextColour', '#eeeeee'), (1, 'ShowNav', 'True'), (1, 'Pause', 'True'),
  (1, 'TitleLink', 'True'), (1, 'BorderColour', '#333333'), (1, 'ContainerBGColour', '#000000'),
  (2, 'ContentType', '2'), (2, 'Width', '600'), (2, 'Height', '200'), (2, 'TransEffect', 'scrollLeft'),
  (2, 'Speed', '3000'), (2, 'TransSpeed', '800'), (2, 'ContainerBGColour', '#f4f4f4'),
  (3, 'ContentType', '3'), (3, 'Template', 'interactive'),
  (4, 'ContentType', '4'), (4, 'Template', 'flexslider'),
  (6, 'ContentType', '1'), (6, 'Width', '100'), (6, 'SliderWidthUnit', '%'), (6, 'Responsive', 'True'),
  (6, 'ShowTextOverlayPos', '4'), (6, 'CustomTextOverlayPos', '10'), (6, 'TitleColour', '#ffffff'),
  (5, 'ContentType', '5'), (5, 'Template', 'fullscreen'), (5, 'TransEffect', 'fade'), (5, 'Speed', '4000'), (5, 'TransSpeed', '1000');
