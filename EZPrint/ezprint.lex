#LID 1033
EZPrint
barcode
barcodes
