CREATE TABLE store_receipt (doc_no text, doc_type text, req_no text, marked char(1));

CREATE TABLE store_receipt_child (itc_slno integer, itc_doc_no text, itc_doc_type text, req_no text,
    it_code text, it_name text, qty numeric, sic_slno integer, marked char(1));

INSERT INTO store_receipt VALUES ('SR1', 'SR', 'REQ1', 'N');
INSERT INTO store_receipt_child VALUES
    (1, 'SR1', 'SR', 'REQ1', 'PAR500', 'Paracetamol 500mg', 20, 1, 'N'),
    (2, 'SR1', 'SR', 'REQ1', 'AMX250', 'Amoxicillin 250mg', 15, 2, 'N'),
    (3, 'SR1', 'SR', 'REQ1', 'ORS200', 'ORS Sachet', 10, 3, 'N');
